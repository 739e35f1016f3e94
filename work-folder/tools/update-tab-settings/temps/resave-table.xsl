<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <!-- update-tab-settings: turns the settings of one table (the get-settings response) into the
       request that saves them back; the tool sets the three parameters for each table. -->
  <xsl:output method='xml' encoding='utf-8'/>
  <xsl:param name='rootType' select="''"/>
  <xsl:param name='userId' select="''"/>
  <xsl:param name='tableId' select="''"/>
  <xsl:template match='/response'>
    <request>
      <save-settings type='{$rootType}-table' tb-id='{$tableId}'>
        <xsl:if test="$userId!=''">
          <xsl:attribute name='user'><xsl:value-of select='$userId'/></xsl:attribute>
        </xsl:if>
        <xsl:if test="$rootType!='user'">
          <xsl:attribute name='lock'>false</xsl:attribute>
        </xsl:if>
        <xsl:copy-of select='table-file'/>
      </save-settings>
    </request>
  </xsl:template>
</xsl:stylesheet>
