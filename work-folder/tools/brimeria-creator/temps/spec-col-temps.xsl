<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <!-- brimeria-creator (make-temps): the column templates that a table's settings name for its
       columns (view/choose/when/call-template); the tool copies those a table uses into its
       template. Each writes the value it is called on. -->
  <xsl:template name='_varc'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_text'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_char'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_numb'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_date'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_time'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
  <xsl:template name='_bool'><xsl:param name='value' select='.'/><xsl:value-of select='$value'/></xsl:template>
</xsl:stylesheet>
