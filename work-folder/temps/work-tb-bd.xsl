<?xml version='1.0' encoding='utf-8'?>
<!-- The work table body (shared/styles/work-table-body.xml) the completion starts from: the column templates of the
     data types whose xslt it names without making a template (lists copy them by name); each writes its value,
     and its _tops form, which a list's column from a repeating area calls, passes the value on to it; the number,
     currency and key columns' _tops forms write their value;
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
  <xsl:template name='_varc_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_varc'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_text_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_text'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_rhtg_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_rhtg'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_char_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_char'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_date_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_date'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_dttm_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_dttm'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_time_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_time'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_bool_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_bool'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_imag_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_imag'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_file_tops'><xsl:param name='value' select='.'/><xsl:call-template name='_file'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
  <xsl:template name='_numb_tops'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_curr_tops'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_nkey_tops'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='drd-tops-temp'><xsl:param name='value' select='.'/><xsl:call-template name='drd-tops-temp'><xsl:with-param name='value' select='$value'/></xsl:call-template></xsl:template>
</xsl:stylesheet>
