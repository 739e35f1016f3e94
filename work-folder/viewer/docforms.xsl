<?xml version='1.0' encoding='utf-8'?>
<!-- The table viewer of a document's form (form-preview.htm): each element a row with its name,
     its attributes and its text, its child elements in a table nested in the row. -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:output method='html' encoding='utf-8'/>
  <xsl:template match='/'>
    <h1>Form</h1>
    <table border='1' cellspacing='0' cellpadding='2'>
      <xsl:apply-templates select='*'/>
    </table>
  </xsl:template>
  <xsl:template match='*'>
    <tr>
      <td valign='top'><b><xsl:value-of select='name()'/></b></td>
      <td valign='top'>
        <xsl:for-each select='@*'>
          <xsl:value-of select='name()'/>="<xsl:value-of select='.'/>"<br/>
        </xsl:for-each>
        <xsl:value-of select='normalize-space(text())'/>
        <xsl:if test='*'>
          <table border='1' cellspacing='0' cellpadding='2'>
            <xsl:apply-templates select='*'/>
          </table>
        </xsl:if>
      </td>
    </tr>
  </xsl:template>
</xsl:stylesheet>
