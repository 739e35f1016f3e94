<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <!-- csv-import: the column formats, one named template each. The save request is copied as it
       is; an element with @format takes what its format makes of @imp-val and @f-params. -->
  <xsl:template match='@*|node()'>
    <xsl:copy><xsl:apply-templates select='@*|node()'/></xsl:copy>
  </xsl:template>
  <xsl:template match='@format|@f-params|@imp-val'/>
  <xsl:template match="*[@format='dec']">
    <xsl:copy><xsl:apply-templates select='@*'/><xsl:if test="@imp-val != ''"><xsl:call-template name='dec'/></xsl:if></xsl:copy>
  </xsl:template>
  <!-- dec(n): the number (decimal comma or point) with n decimals, e.g. dec(2) of 2,5 is 2.50; an empty cell stays empty -->
  <xsl:template name='dec'>
    <xsl:value-of select="format-number(translate(@imp-val, ',', '.'), substring('0.0000000000', 1, 1 + (@f-params &gt; 0) + @f-params))"/>
  </xsl:template>
</xsl:stylesheet>
