<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <!-- brimeria-creator: a table file whose table has view/public, passed on as the settings
       response the tool reads (response/table-file). -->
  <xsl:template match='table-file'>
    <response><xsl:copy-of select='.'/></response>
  </xsl:template>
</xsl:stylesheet>
