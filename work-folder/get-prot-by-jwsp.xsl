<?xml version='1.0' encoding='utf-8'?>
<!-- A JSON-WSP service description, as CblvJsonParser hands it over (jsn:wrapper/jsn:root with
     servicename, url, types and methods), to the service protocol: one request per method in a
     group named after the service, its body the JSON object (jsn:root) with methodname and args,
     its answer the result; a description type becomes a by-type element under pd:elements. JSON-WSP
     types string, number, float, boolean and attachment give a content-value, a list ([type])
     gives multiple, any other name a type-of. -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'
    xmlns:jsn='http://www.alvaro.com/actions/json'
    xmlns:pd='http://www.alvaro.com/actions/protocol-description'
    exclude-result-prefixes='jsn'>

  <xsl:output method='xml' encoding='utf-8' indent='yes'/>

  <xsl:param name='applicationName' select="''"/>

  <xsl:variable name='jsn' select="'http://www.alvaro.com/actions/json'"/>

  <xsl:template match='/'>
    <xsl:apply-templates select='jsn:wrapper/jsn:root'/>
  </xsl:template>

  <xsl:template match='jsn:root'>
    <pd:service-protocol application-name='{$applicationName}' service-name='{servicename}'>
      <pd:requests>
        <pd:requests-group name='{servicename}'>
          <xsl:for-each select='methods/*'>
            <pd:request>
              <xsl:attribute name='name'><xsl:call-template name='name'/></xsl:attribute>
              <xsl:call-template name='descr'/>
              <pd:service-features binding-style='none' address-location='{/jsn:wrapper/jsn:root/url}'/>
              <pd:request-structure>
                <pd:element name='root' ns='{$jsn}' ns-prefix='jsn'>
                  <pd:element name='methodname' content-value='string' required='true'>
                    <xsl:attribute name='default'><xsl:call-template name='name'/></xsl:attribute>
                  </pd:element>
                  <pd:element name='args'>
                    <xsl:for-each select='params/*'>
                      <xsl:sort select='def_order' data-type='number'/>
                      <xsl:call-template name='item'>
                        <xsl:with-param name='required' select='not(optional="true")'/>
                      </xsl:call-template>
                    </xsl:for-each>
                  </pd:element>
                </pd:element>
              </pd:request-structure>
              <pd:response-structure>
                <pd:element name='root' ns='{$jsn}' ns-prefix='jsn'>
                  <xsl:for-each select='ret_info'>
                    <xsl:call-template name='item'>
                      <xsl:with-param name='name' select="'result'"/>
                    </xsl:call-template>
                  </xsl:for-each>
                </pd:element>
              </pd:response-structure>
            </pd:request>
          </xsl:for-each>
        </pd:requests-group>
      </pd:requests>
      <pd:elements>
        <xsl:for-each select='types/*'>
          <pd:element by-type='true'>
            <xsl:attribute name='name'><xsl:call-template name='name'/></xsl:attribute>
            <xsl:for-each select='*'>
              <xsl:call-template name='item'/>
            </xsl:for-each>
          </pd:element>
        </xsl:for-each>
      </pd:elements>
    </pd:service-protocol>
  </xsl:template>

  <!-- the JSON name of the current property -->
  <xsl:template name='name'>
    <xsl:choose>
      <xsl:when test='@orig-name'><xsl:value-of select='@orig-name'/></xsl:when>
      <xsl:otherwise><xsl:value-of select='local-name()'/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>

  <xsl:template name='descr'>
    <xsl:if test='doc_lines/jsn:element'>
      <xsl:attribute name='descr'>
        <xsl:for-each select='doc_lines/jsn:element'>
          <xsl:if test='position() > 1'><xsl:text> </xsl:text></xsl:if>
          <xsl:value-of select='.'/>
        </xsl:for-each>
      </xsl:attribute>
    </xsl:if>
  </xsl:template>

  <!-- a parameter, result or type field: its type is the text of "type" (of a parameter or
       result) or its own text (of a type field); a list holds the type in its one item -->
  <xsl:template name='item'>
    <xsl:param name='name'/>
    <xsl:param name='required' select='false()'/>
    <xsl:variable name='def' select='type | self::*[not(type)]'/>
    <xsl:variable name='type' select='string($def/jsn:element[1] | $def[not(jsn:element)])'/>
    <pd:element>
      <xsl:attribute name='name'>
        <xsl:choose>
          <xsl:when test='$name != ""'><xsl:value-of select='$name'/></xsl:when>
          <xsl:otherwise><xsl:call-template name='name'/></xsl:otherwise>
        </xsl:choose>
      </xsl:attribute>
      <xsl:choose>
        <xsl:when test='$type = "string" or $type = "attachment"'>
          <xsl:attribute name='content-value'>string</xsl:attribute>
        </xsl:when>
        <xsl:when test='$type = "number" or $type = "float"'>
          <xsl:attribute name='content-value'>number</xsl:attribute>
        </xsl:when>
        <xsl:when test='$type = "boolean"'>
          <xsl:attribute name='content-value'>boolean</xsl:attribute>
        </xsl:when>
        <xsl:otherwise>
          <xsl:attribute name='type-of'><xsl:value-of select='$type'/></xsl:attribute>
        </xsl:otherwise>
      </xsl:choose>
      <xsl:if test='$def/jsn:element'>
        <xsl:attribute name='multiple'>true</xsl:attribute>
      </xsl:if>
      <xsl:if test='$required'>
        <xsl:attribute name='required'>true</xsl:attribute>
      </xsl:if>
      <xsl:call-template name='descr'/>
    </pd:element>
  </xsl:template>

</xsl:stylesheet>
