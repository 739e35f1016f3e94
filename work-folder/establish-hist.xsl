<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:param name='fromVersion' select="''"/>
  <xsl:template match='/XDS'>
    <XDS>
      <Final_Definitions>
        <xsl:apply-templates select='Final_Definitions/Definition_Group'/>
      </Final_Definitions>
    </XDS>
  </xsl:template>
  <xsl:template match='Definition_Group'>
    <Definition_Group>
      <xsl:apply-templates select='DocumentDef'/>
    </Definition_Group>
  </xsl:template>
  <xsl:template match='DocumentDef'>
    <DocumentDef from-version='{$fromVersion}' updated-at='{$fromVersion}'>
      <xsl:copy-of select='name | short | id | section | secrecy-lev | view-of | pseudo'/>
      <xsl:apply-templates select='content'/>
    </DocumentDef>
  </xsl:template>
  <xsl:template match='content | area | element'>
    <xsl:copy>
      <xsl:copy-of select='@*'/>
      <xsl:copy-of select='xsource-way'/>
      <xsl:apply-templates select='area | element'/>
    </xsl:copy>
  </xsl:template>
</xsl:stylesheet>
