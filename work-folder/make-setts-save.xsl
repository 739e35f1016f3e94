<?xml version='1.0' encoding='utf-8'?>
<!-- The server client window's x-settings transfer (frmFxnClient.DuXSettsUpdate): from xsett-data, the
     target server's settings (result[@type='target-settings']) and the source server's
     (result[@type='source-settings']), rows with pdk changed label name type descr value, the
     save-document for the target server: each source setting whose name the target lacks as a new
     x_settings document of group 0, and, with updateValues true(), with its value; with updateValues,
     the target's setting of a source setting's name whose value differs takes the source's value. The
     value goes into the element of the setting's type. -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:output method='xml' encoding='utf-8'/>

  <xsl:param name='updateValues' select='false()'/>

  <xsl:variable name='target' select="//result[@type='target-settings']/row"/>

  <xsl:template match='/'>
    <save-document>
      <xsl:for-each select="//result[@type='source-settings']/row">
        <xsl:variable name='same' select="$target[@name = current()/@name][1]"/>
        <xsl:choose>
          <xsl:when test='not($same)'>
            <x_settings dkey='#{position()}'>
              <identification>
                <label><xsl:value-of select='@label'/></label>
                <name><xsl:value-of select='@name'/></name>
                <group>0</group>
                <description><xsl:value-of select='@descr'/></description>
              </identification>
              <setting>
                <data_type><xsl:value-of select='@type'/></data_type>
                <xsl:if test='$updateValues'><xsl:apply-templates select='.'/></xsl:if>
              </setting>
            </x_settings>
          </xsl:when>
          <xsl:when test='$updateValues and @value and string($same/@value) != @value'>
            <x_settings dkey='{$same/@pdk}'>
              <setting><xsl:apply-templates select='.'><xsl:with-param name='changed' select='true()'/></xsl:apply-templates></setting>
            </x_settings>
          </xsl:when>
        </xsl:choose>
      </xsl:for-each>
    </save-document>
  </xsl:template>

  <!-- the row's value in the element of its type: varc varchar_value, numb number_value, and so on -->
  <xsl:template match='row'>
    <xsl:param name='changed' select='false()'/>
    <xsl:variable name='kind' select="substring-before(substring-after(' varc=varchar numb=number decm=decimal bool=bool date=date time=time nkey=nkey ', concat(' ', @type, '=')), ' ')"/>
    <xsl:if test="$kind != '' and @value">
      <xsl:element name='{$kind}_value'>
        <xsl:if test='$changed'><xsl:attribute name='changed'>true</xsl:attribute></xsl:if>
        <xsl:value-of select='@value'/>
      </xsl:element>
    </xsl:if>
  </xsl:template>

</xsl:stylesheet>
