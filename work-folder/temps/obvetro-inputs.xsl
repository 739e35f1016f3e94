<?xml version='1.0' encoding='utf-8'?>
<!-- The server client window's extra functions (frmFxnClient, OBVETRO): the requests they send. Each
     call transforms a node of one document whose root is input:
     1. input, holding the production server's answer to get-document (response/document-set): the
        request to the local server for the local copies of the documents they name (the local
        documents whose source key is the production key of the foreign key);
     2. the local server's answer to 1, response[@type='ph-4-request'], beside the production answer:
        the save-document of the production documents as new local documents, their foreign keys the
        local copies' keys (a key with no local copy is left out) and their source key the production key;
     3. input/financni_zaznam, a local record, with input/row (the production keys of the documents it
        names: p1-key, pj-key, p2-key) and input/response (the production server's answer to the save of
        its files): the save-document of the record as a new production document, its file additions
        naming the files saved there.
     The documents' foreign keys (@fdk) are named by their element: $tables gives the table of the
     documents each names, $production-keys the column of input/row that holds its production key. -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:output method='xml' encoding='utf-8'/>

  <xsl:variable name='tables' select="' odberatel=kntk pracovnik=prcv schvalil=prcv projekt=prjk ukol=ukol '"/>
  <xsl:variable name='production-keys' select="' pracovnik=p1-key projekt=pj-key schvalil=p2-key '"/>

  <!-- the value for the context element's name in a map of ' name=value ' -->
  <xsl:template name='value-of-name'>
    <xsl:param name='map'/>
    <xsl:value-of select="substring-before(substring-after($map, concat(' ', local-name(), '=')), ' ')"/>
  </xsl:template>

  <!-- 1. the local copies of the documents the production documents name -->
  <xsl:template match='input'>
    <request>
      <sql-query>
        <xsl:for-each select='response/document-set/*//*[number(@fdk) &gt; 0]'>
          <xsl:variable name='table'>
            <xsl:call-template name='value-of-name'><xsl:with-param name='map' select='$tables'/></xsl:call-template>
          </xsl:variable>
          <xsl:if test="$table != ''">
            <select type='{local-name()}'>SELECT pdk as 'pdk', xc_srckey as 'key' FROM dbo.<xsl:value-of select='$table'/>-!- WHERE xc_srckey = <xsl:value-of select='number(@fdk)'/></select>
          </xsl:if>
        </xsl:for-each>
      </sql-query>
    </request>
  </xsl:template>

  <!-- 2. the production documents saved on the local server -->
  <xsl:template match="response[@type='ph-4-request']">
    <request>
      <save-document>
        <xsl:apply-templates select='../response/document-set/*' mode='copy'/>
      </save-document>
    </request>
  </xsl:template>

  <!-- 3. the local record saved on the production server -->
  <xsl:template match='input/financni_zaznam'>
    <request>
      <save-document>
        <xsl:apply-templates select='.' mode='copy'/>
      </save-document>
    </request>
  </xsl:template>

  <!-- a document is saved as a new one; a copy from production keeps its production key as its source key -->
  <xsl:template match='document-set/* | input/financni_zaznam' mode='copy'>
    <xsl:copy>
      <xsl:attribute name='dkey'>#<xsl:value-of select='@dkey'/></xsl:attribute>
      <xsl:apply-templates mode='copy'/>
      <xsl:if test='parent::document-set and not(x_common)'>
        <x_common><source_key><xsl:value-of select='@dkey'/></source_key></x_common>
      </xsl:if>
    </xsl:copy>
  </xsl:template>

  <xsl:template match='document-set/*/x_common' mode='copy'>
    <xsl:copy>
      <xsl:apply-templates mode='copy'/>
      <xsl:if test='not(source_key)'><source_key><xsl:value-of select='../@dkey'/></source_key></xsl:if>
    </xsl:copy>
  </xsl:template>

  <xsl:template match='document-set/*/x_common/source_key' mode='copy'>
    <source_key><xsl:value-of select='../../@dkey'/></source_key>
  </xsl:template>

  <!-- a file of the record: the path the production server saved it at, where it saved one of its name -->
  <xsl:template match="input/financni_zaznam/x_common/addition[type='file']/reference" mode='copy'>
    <xsl:variable name='reference' select="concat('/', .)"/>
    <xsl:variable name='saved' select="/input/response/save-files/file[@path != '' and substring($reference, string-length($reference) - string-length(@name)) = concat('/', @name)]"/>
    <reference>
      <xsl:choose>
        <xsl:when test='$saved'><xsl:value-of select='$saved/@path'/></xsl:when>
        <xsl:otherwise><xsl:value-of select='.'/></xsl:otherwise>
      </xsl:choose>
    </reference>
  </xsl:template>

  <!-- rows are new rows; a foreign key is the key of the same document on the other server -->
  <xsl:template match='*' mode='copy'>
    <xsl:variable name='fdk'>
      <xsl:choose>
        <xsl:when test='not(@fdk)'/>
        <xsl:when test='ancestor::document-set'>
          <xsl:value-of select="/input/response[@type='ph-4-request']/sql-query-result/result[@type = local-name(current())]/row[@key = current()/@fdk]/@pdk"/>
        </xsl:when>
        <xsl:otherwise>
          <xsl:variable name='column'>
            <xsl:call-template name='value-of-name'><xsl:with-param name='map' select='$production-keys'/></xsl:call-template>
          </xsl:variable>
          <xsl:value-of select='/input/row/@*[local-name() = $column]'/>
        </xsl:otherwise>
      </xsl:choose>
    </xsl:variable>
    <xsl:copy>
      <xsl:copy-of select="@*[local-name() != 'fdk' and local-name() != 'skey']"/>
      <xsl:if test='@skey'><xsl:attribute name='skey'>#<xsl:value-of select='@skey'/></xsl:attribute></xsl:if>
      <xsl:if test='number($fdk) &gt; 0'><xsl:attribute name='fdk'><xsl:value-of select='$fdk'/></xsl:attribute></xsl:if>
      <xsl:apply-templates mode='copy'/>
    </xsl:copy>
  </xsl:template>

</xsl:stylesheet>
