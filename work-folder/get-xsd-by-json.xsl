<?xml version='1.0' encoding='utf-8'?>
<!-- JSON sample data, as CblvJsonParser hands it over (jsn:wrapper/jsn:root, one element per
     property with its JSON kind in @type, an array's items as jsn:element), to the XML schema of
     that document: target namespace jsn, the root element "root" with its type name in
     xsd:appinfo, local elements unqualified except jsn:element; an array is described by its first
     item, an empty object or array admits any content. -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'
    xmlns:xsd='http://www.w3.org/2001/XMLSchema' xmlns:jsn='http://www.alvaro.com/actions/json'>

  <xsl:output method='xml' encoding='utf-8' indent='yes'/>

  <xsl:template match='/'>
    <xsd:schema targetNamespace='http://www.alvaro.com/actions/json' elementFormDefault='unqualified'>
      <xsl:apply-templates select='jsn:wrapper/jsn:root'/>
    </xsd:schema>
  </xsl:template>

  <xsl:template match='jsn:root'>
    <xsd:element name='root'>
      <xsd:appinfo>
        <jsn:type-name><xsl:value-of select='@type-name'/></jsn:type-name>
      </xsd:appinfo>
      <xsl:call-template name='content'/>
    </xsd:element>
  </xsl:template>

  <xsl:template match='*'>
    <xsd:element name='{local-name()}'>
      <xsl:if test='self::jsn:element'>
        <xsl:attribute name='form'>qualified</xsl:attribute>
        <xsl:attribute name='minOccurs'>0</xsl:attribute>
        <xsl:attribute name='maxOccurs'>unbounded</xsl:attribute>
      </xsl:if>
      <xsl:choose>
        <xsl:when test='@type="number"'>
          <xsl:attribute name='type'>xsd:decimal</xsl:attribute>
        </xsl:when>
        <xsl:when test='@type="boolean"'>
          <xsl:attribute name='type'>xsd:boolean</xsl:attribute>
        </xsl:when>
        <xsl:when test='@type="string" or @type="null"'>
          <xsl:attribute name='type'>xsd:string</xsl:attribute>
        </xsl:when>
      </xsl:choose>
      <xsl:if test='@orig-name'>
        <xsd:annotation>
          <xsd:appinfo>
            <jsn:orig-name><xsl:value-of select='@orig-name'/></jsn:orig-name>
          </xsd:appinfo>
        </xsd:annotation>
      </xsl:if>
      <xsl:if test='not(@type="number" or @type="boolean" or @type="string" or @type="null")'>
        <xsl:call-template name='content'/>
      </xsl:if>
    </xsd:element>
  </xsl:template>

  <xsl:template name='content'>
    <xsd:complexType>
      <xsd:sequence>
        <xsl:choose>
          <xsl:when test='@type="array" and jsn:element'>
            <xsl:apply-templates select='jsn:element[1]'/>
          </xsl:when>
          <xsl:when test='not(@type="array") and *'>
            <xsl:apply-templates select='*'/>
          </xsl:when>
          <xsl:otherwise>
            <xsd:any minOccurs='0' maxOccurs='unbounded' processContents='skip'/>
          </xsl:otherwise>
        </xsl:choose>
      </xsd:sequence>
    </xsd:complexType>
  </xsl:template>

</xsl:stylesheet>
