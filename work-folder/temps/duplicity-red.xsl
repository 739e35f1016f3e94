<?xml version='1.0' encoding='utf-8'?>
<!-- Duplicity reduction of a document type (roles/<role>/<document>/duplicity-red.xsl). The program names the
     document (docType) and its table (mainTab), puts one select per referencing document into the sql-query of
     'selects' (with ##redundants## for the list of the documents to remove) and a template for each of them.
     The duplicity-reducer tool sends those selects, sets the parameters below and turns the answer, with its
     key-converter, into the request that saves the reduction: the redundant documents deleted, the references
     to them moved to the preserved one, and their attachments copied to it when keepAttachs. -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:output method='xml' encoding='utf-8'/>
  <xsl:variable name='docType' select="''"/>
  <xsl:variable name='mainTab' select="''"/>
  <xsl:param name='redundantPdkList' select="''"/>
  <xsl:param name='preservedPdk' select='0'/>
  <xsl:param name='joinRefsOnRemoved' select='false()'/>
  <xsl:param name='keepAttachs' select='false()'/>
  <xsl:template name='selects'><sql-query/></xsl:template>
  <xsl:template match='/response'>
    <request>
      <save-document>
        <xsl:call-template name='removeRedundants'>
          <xsl:with-param name='list' select="concat($redundantPdkList, ',')"/>
        </xsl:call-template>
        <xsl:if test="$keepAttachs and sql-query-result/result[@type='__attachs']/row">
          <xsl:element name='{$docType}'>
            <xsl:attribute name='dkey'><xsl:value-of select='$preservedPdk'/></xsl:attribute>
            <x_common>
              <xsl:for-each select="sql-query-result/result[@type='__attachs']/row">
                <addition skey='#a{position()}'>
                  <add_type__ changed='true'>file</add_type__>
                  <icon changed='true'><xsl:value-of select='@icon'/></icon>
                  <caption changed='true'><xsl:value-of select='@caption'/></caption>
                  <private changed='true'><xsl:value-of select='@private'/></private>
                  <reference changed='true'><xsl:value-of select='@reference'/></reference>
                  <comment changed='true'><xsl:value-of select='@comment'/></comment>
                </addition>
              </xsl:for-each>
            </x_common>
          </xsl:element>
        </xsl:if>
        <xsl:apply-templates select="sql-query-result/result[@type!='__attachs']/row"/>
      </save-document>
    </request>
  </xsl:template>
  <!-- Each document of the comma list: deleted, and with joinRefsOnRemoved a link to the preserved one. -->
  <xsl:template name='removeRedundants'>
    <xsl:param name='list'/>
    <xsl:variable name='pdk' select="normalize-space(substring-before($list, ','))"/>
    <xsl:if test="$pdk!=''">
      <xsl:element name='{$docType}'>
        <xsl:attribute name='dkey'><xsl:value-of select='$pdk'/></xsl:attribute>
        <x_common>
          <deleted changed='true'>true</deleted>
          <xsl:if test='$joinRefsOnRemoved'>
            <addition skey='#r1'>
              <add_type__ changed='true'>link</add_type__>
              <doctype changed='true'><xsl:value-of select='$docType'/></doctype>
              <dockey changed='true'><xsl:value-of select='$preservedPdk'/></dockey>
            </addition>
          </xsl:if>
        </x_common>
      </xsl:element>
    </xsl:if>
    <xsl:if test="substring-after($list, ',')!=''">
      <xsl:call-template name='removeRedundants'>
        <xsl:with-param name='list' select="substring-after($list, ',')"/>
      </xsl:call-template>
    </xsl:if>
  </xsl:template>
  <!-- A specify key of a moved reference: its new key in the preserved document where the tool found one. -->
  <xsl:template name='fskConverter'>
    <xsl:param name='keyName'/>
    <xsl:param name='keyValue'/>
    <xsl:variable name='newKey' select="/*/key-converter/key[@name=$keyName and @orig=$keyValue]/@new"/>
    <xsl:choose>
      <xsl:when test='$newKey'><xsl:value-of select='$newKey'/></xsl:when>
      <xsl:otherwise><xsl:value-of select='$keyValue'/></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
