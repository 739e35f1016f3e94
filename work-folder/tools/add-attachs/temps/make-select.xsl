<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <!-- add-attachs: the request that finds the documents whose column idCol of table idTable holds
       one of the ids of the files (/ids/id/@value), as rows with @pdk and @id. -->
  <xsl:output method='xml' encoding='utf-8'/>
  <xsl:param name='idTable' select="''"/>
  <xsl:param name='idCol' select="''"/>
  <xsl:param name='txtId' select='false()'/>
  <xsl:template match='/ids'>
    <request>
      <sql-query>
        <select type='add-attachs'>
          <xsl:value-of select="concat('SELECT pdk as ', &quot;'pdk'&quot;, ', ', $idCol, ' as ', &quot;'id'&quot;, ' FROM dbo.', $idTable, '-!- WHERE xc_del = 0 AND ', $idCol, ' IN (')"/>
          <xsl:for-each select='id'>
            <xsl:if test='position() > 1'>, </xsl:if>
            <xsl:choose>
              <xsl:when test='$txtId'><xsl:value-of select="concat(&quot;'&quot;, @value, &quot;'&quot;)"/></xsl:when>
              <xsl:otherwise><xsl:value-of select='@value'/></xsl:otherwise>
            </xsl:choose>
          </xsl:for-each>
          <xsl:text>)</xsl:text>
        </select>
      </sql-query>
    </request>
  </xsl:template>
</xsl:stylesheet>
