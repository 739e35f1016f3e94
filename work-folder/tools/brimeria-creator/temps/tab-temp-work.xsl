<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform' xmlns:env='http://schemas.xmlsoap.org/soap/envelope/' xmlns:act='http://www.alvaro.com/actions/inner' exclude-result-prefixes='env act'>
  <!-- brimeria-creator (make-temps): the work copy of a table template. The tool sets the variables
       from the table's settings, adds each visible column's header, cells and column template, drops
       the parts the table doesn't use and saves it as the table's template (tab<id>.xsl), which turns
       the table's select result (response/sql-query-result/result/row) into the table; a presorted
       table first into a response/sorted-table of its rows. The params are the page's. -->
  <xsl:variable name='colCount' select='0'/>
  <xsl:variable name='grpByPdk' select='false()'/>
  <xsl:variable name='cutTextAt' select="''"/>
  <xsl:variable name='noView' select='false()'/>
  <xsl:variable name='ignoreItemVwType' select='false()'/>
  <xsl:variable name='skipTotalsTr' select='true()'/>
  <xsl:variable name='tableName' select="''"/>
  <xsl:variable name='tableId' select="''"/>
  <xsl:variable name='tabDocType' select="''"/>
  <xsl:variable name='pdkName' select="'pdk'"/>
  <xsl:variable name='tabDbType' select="''"/>
  <xsl:variable name='delimE' select="''"/>
  <xsl:param name='colsVertical'>|<xsl:for-each select='//row/@*'><xsl:value-of select='name()'/>|</xsl:for-each></xsl:param>
  <xsl:param name='tableRange' select="'data'"/>
  <xsl:param name='selects' select='0'/>
  <xsl:param name='forceDataAtts' select="'no'"/>
  <xsl:param name='separLineOff' select="'no'"/>
  <xsl:param name='emptyChar' select="'&#160;'"/>
  <xsl:param name='sortBy' select="'default'"/>
  <xsl:template match='/response/sql-query-result'>
    <response><sorted-table><result><xsl:call-template name='sortResult'/></result></sorted-table></response>
  </xsl:template>
  <xsl:template match='/response/action/env:Envelope/env:Body/act:action-response/act:sorted-table'>
    <response><sorted-table><result><xsl:for-each select='act:rows/act:row'><xsl:call-template name='rowPresort'/></xsl:for-each></result></sorted-table></response>
  </xsl:template>
  <xsl:template match='/response/sorted-table'>
    <xsl:apply-templates select='result'/>
  </xsl:template>
  <xsl:template match='/response/sql-query-result'>
    <xsl:apply-templates select='result'/>
  </xsl:template>
  <xsl:template name='sortResult'>
    <xsl:choose>
      <xsl:when test="$sortBy='default'">
        <xsl:for-each select='result[1]/row'><xsl:call-template name='rowPresort'/></xsl:for-each>
      </xsl:when>
    </xsl:choose>
  </xsl:template>
  <xsl:template name='rowPresort'>
    <xsl:param name='prePhase' select='0'/>
    <xsl:choose>
      <xsl:when test='$prePhase=0'><row><xsl:copy-of select='@*'/></row></xsl:when>
    </xsl:choose>
  </xsl:template>
  <xsl:template name='getDocTypeByResType'>
    <xsl:attribute name='doc-type'>
      <xsl:choose><xsl:when test='not(../@type)'><xsl:value-of select='$tabDocType'/></xsl:when></xsl:choose>
    </xsl:attribute>
  </xsl:template>
  <xsl:template match='result'>
    <xsl:choose>
      <xsl:when test='$noView'><result><xsl:apply-templates select='row###row-filter###'/></result></xsl:when>
      <xsl:otherwise>
        <table data-id='{$tableId}' data-name='{$tableName}' data-doc-type='{$tabDocType}'>
          <xsl:if test='$colCount &gt; 0'><thead><tr><xsl:if test='$selects=1'><th/></xsl:if></tr></thead></xsl:if>
          <tbody><xsl:apply-templates select='row###row-filter###'/></tbody>
          <xsl:if test='not($skipTotalsTr)'><tfoot><xsl:call-template name='mainTotals'/></tfoot></xsl:if>
        </table>
      </xsl:otherwise>
    </xsl:choose>
  </xsl:template>
  <xsl:template match='result/row'>
    <xsl:if test='not($grpByPdk and @*[name()=$pdkName] = preceding-sibling::row[1]/@*[name()=$pdkName])'>
      <xsl:choose>
        <xsl:when test='$noView'><row/></xsl:when>
        <xsl:otherwise>
          <xsl:if test="$delimE!='' and not(@*[name()=$delimE] = preceding-sibling::row[1]/@*[name()=$delimE])"><xsl:call-template name='blockSubhead'/></xsl:if>
          <tr/>
          <xsl:if test="$delimE!='' and not(@*[name()=$delimE] = following-sibling::row[1]/@*[name()=$delimE])"><xsl:call-template name='blockSubtotals'/></xsl:if>
        </xsl:otherwise>
      </xsl:choose>
    </xsl:if>
  </xsl:template>
  <xsl:template match='result/row/@*'>
    <xsl:param name='insertLabel' select='true()'/>
    <xsl:variable name='attName' select='name()'/>
    <xsl:for-each select='..'>
      <xsl:choose/>
    </xsl:for-each>
  </xsl:template>
  <xsl:template name='col-temp-sample'>
    <xsl:param name='insertLabel' select='false()'/>
    <xsl:if test='$insertLabel'><span/></xsl:if>
    <xsl:choose>
      <xsl:when test='@id'><xsl:for-each select='@id'/></xsl:when>
    </xsl:choose>
  </xsl:template>
  <xsl:template name='blockSubhead'>
    <tr><th colspan='{$colCount + $selects}'><xsl:apply-templates select='@*[name()=$delimE]'/></th></tr>
  </xsl:template>
  <xsl:template name='_separ_line'>
    <xsl:param name='idLabel'/>
    <xsl:param name='title'/>
    <xsl:param name='cell' select="'td'"/>
    <xsl:variable name='col' select="substring-before(substring-after($idLabel, '('), ')')"/>
    <xsl:choose>
      <xsl:when test="$cell='td' and not($separLineOff='yes')">
        <xsl:if test="@*[contains($idLabel, concat('(', name(), ')')) and .!='']"><tr><td colspan='{$colCount + $selects}'><xsl:call-template name='_separ_line'><xsl:with-param name='idLabel' select='$idLabel'/><xsl:with-param name='title' select='$title'/><xsl:with-param name='cell' select="'span'"/></xsl:call-template></td></tr></xsl:if>
      </xsl:when>
      <xsl:when test="$col!=''">
        <xsl:for-each select="@*[name()=$col and .!='']"><xsl:element name='{$cell}'><span class='label'><xsl:value-of select="substring-before(concat($title, '|'), '|')"/>: </span><xsl:value-of select='.'/></xsl:element></xsl:for-each>
        <xsl:call-template name='_separ_line'><xsl:with-param name='idLabel' select="substring-after($idLabel, ')')"/><xsl:with-param name='title' select="substring-after($title, '|')"/><xsl:with-param name='cell' select='$cell'/></xsl:call-template>
      </xsl:when>
    </xsl:choose>
  </xsl:template>
  <xsl:template name='blockSubtotals'>
    <tr/>
  </xsl:template>
  <xsl:template name='mainTotals'>
    <tr/>
  </xsl:template>
</xsl:stylesheet>
