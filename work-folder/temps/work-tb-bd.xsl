<?xml version='1.0' encoding='utf-8'?>
<!-- The work table body (shared/styles/work-table-body.xml) the completion starts from: the column templates of the
     data types whose xslt it names without making a template (lists copy them by name); each writes its value;
     a drop-down's list copies drd-tops-temp as <list>_tops, its inner call renamed to the list's template -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:template name='_varc'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_text'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_rhtg'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_char'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_date'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_dttm'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_time'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_bool'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_imag'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_file'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='drd-tops-temp'><xsl:param name='value' select='.'/><xsl:call-template name='drd-tops-temp'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
</xsl:stylesheet>
