<?xml version="1.0" encoding="utf-8"?>
<!-- The XDS designer's property help (CblvDesignXDS.HlpGetPropHelpHtml): one section of xds-design-help.xml,
     its caption, name and parts. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8"/>
  <xsl:template match="section">
    <h4><xsl:value-of select="@caption"/> (<xsl:value-of select="@name"/>)</h4>
    <p><xsl:value-of select="@parts"/></p>
  </xsl:template>
</xsl:stylesheet>
