<?xml version="1.0" encoding="utf-8"?>
<!-- The XDS designer's single definition (CblvDesignXDS.NvgGetDefHtml): its properties and their values in a
     table allTabWidth wide. CDatDesignedXDS.LoadDefActStyle sets lang1-lang16. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8"/>
  <xsl:param name="allTabWidth" select="600"/>
  <xsl:param name="lang1"/><xsl:param name="lang2"/><xsl:param name="lang3"/><xsl:param name="lang4"/><xsl:param name="lang5"/>
  <xsl:param name="lang6"/><xsl:param name="lang7"/><xsl:param name="lang8"/><xsl:param name="lang9"/><xsl:param name="lang10"/>
  <xsl:param name="lang11"/><xsl:param name="lang12"/><xsl:param name="lang13"/><xsl:param name="lang14"/><xsl:param name="lang15"/>
  <xsl:param name="lang16"/>
  <xsl:template match="*">
    <table width="{$allTabWidth}">
      <tr><th><xsl:value-of select="$lang1"/></th><th><xsl:value-of select="$lang2"/></th></tr>
      <xsl:for-each select="*[not(*)]">
        <tr><td><xsl:value-of select="name()"/></td><td><xsl:value-of select="."/>
          <xsl:for-each select="@*[not(name()='nvg-ids' or name()='x-chngs' or name()='x-bookmark' or name()='br-opened')]"><xsl:if test="position() &gt; 1"><xsl:value-of select="' '"/></xsl:if><xsl:value-of select="concat(name(), '=', .)"/></xsl:for-each></td></tr>
      </xsl:for-each>
    </table>
  </xsl:template>
</xsl:stylesheet>
