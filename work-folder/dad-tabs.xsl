<?xml version='1.0' encoding='utf-8'?>
<!-- The version's database tables from its DAD, one line per field (development/db-tabs.csv) -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:output method='text' encoding='utf-8'/>
  <xsl:template match='/DAD'>
    <xsl:text>group;document;table;field;d-type;x-source&#10;</xsl:text>
    <xsl:for-each select='DocumentGroup/document/array[not(@foreign-main=&apos;True&apos;)]/field'>
      <xsl:value-of select='concat(../../../@name, &apos;;&apos;, ../../@name, &apos;;&apos;, ../@table, &apos;;&apos;, @name, &apos;;&apos;, @d-type, &apos;;&apos;, @x-source, &apos;&#10;&apos;)'/>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
