<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <!-- add-attachs: the request that saves the uploaded files (/ids/id[@pdk]/file[@file-ref]) as file
       additions of their documents. The tool calls commonContent for documents found by their id, or
       fills specialContent with the document template for new documents, and sets the parameters. -->
  <xsl:output method='xml' encoding='utf-8'/>
  <xsl:param name='docName' select="''"/>
  <xsl:param name='urlPrfx' select="''"/>
  <xsl:param name='constNm' select="''"/>
  <xsl:param name='insMark' select="''"/>
  <xsl:param name='cutIdNm' select="'0'"/>
  <xsl:param name='comment' select="''"/>
  <xsl:template match='/ids'>
    <request>
      <save-document>
        <xsl:for-each select='id[@pdk]'>
          <xsl:call-template name='commonContent'/>
        </xsl:for-each>
      </save-document>
    </request>
  </xsl:template>
  <xsl:template name='commonContent'>
    <xsl:element name='{$docName}'>
      <xsl:attribute name='dkey'><xsl:value-of select='@pdk'/></xsl:attribute>
      <x_common>
        <xsl:call-template name='makeFiles'/>
      </x_common>
    </xsl:element>
  </xsl:template>
  <xsl:template name='specialContent'/>
  <!-- One file addition per uploaded file: its caption the file's name (without the id when cutIdNm
       gives the id's length, or constNm), after the insert mark. -->
  <xsl:template name='makeFiles'>
    <xsl:for-each select='file[@file-ref]'>
      <addition skey='#f{position()}'>
        <add_type__ changed='true'>file</add_type__>
        <icon changed='true'><xsl:value-of select='@ext'/></icon>
        <caption changed='true'>
          <xsl:value-of select='$insMark'/>
          <xsl:choose>
            <xsl:when test="$constNm!=''"><xsl:value-of select='$constNm'/></xsl:when>
            <xsl:otherwise><xsl:value-of select='substring(., number($cutIdNm) + 1)'/></xsl:otherwise>
          </xsl:choose>
        </caption>
        <reference changed='true'><xsl:value-of select='concat($urlPrfx, @file-ref)'/></reference>
        <comment changed='true'><xsl:value-of select='$comment'/></comment>
      </addition>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
