<?xml version='1.0' encoding='utf-8'?>
<!-- The install's list of updates (<web-root>/versions/vers-actu-list.xml): the versions newest first -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:output method='xml' encoding='utf-8'/>
  <xsl:template match='updates-list'>
    <updates-list>
      <xsl:copy-of select='@*'/>
      <xsl:for-each select='version'>
        <xsl:sort select='@major * 10000 + @minor * 100 + @revision' data-type='number' order='descending'/>
        <xsl:copy-of select='.'/>
      </xsl:for-each>
    </updates-list>
  </xsl:template>
</xsl:stylesheet>
