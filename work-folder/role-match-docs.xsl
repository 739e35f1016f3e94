<?xml version='1.0' encoding='utf-8'?>
<!-- A role's document list (roles/<role>/match-docs.xml) from the role's XDS. The codes are the sums of the ids of
     the document's editable, selectable and read-only parts: two roles with the same codes see the same document.
     ext-purposes lists its mappings' purposes (the install copies their files). The program sets the three
     variables before each transform. -->
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <xsl:output method='xml' encoding='utf-8'/>
  <xsl:variable name='actualVersion' select="''"/>
  <xsl:variable name='lightUpgrade' select='false()'/>
  <xsl:variable name='updatingRole' select='false()'/>
  <xsl:template match='/'>
    <role-match>
      <role-doc-list>
        <xsl:apply-templates select='XDS/Final_Definitions/Definition_Group/DocumentDef'/>
      </role-doc-list>
    </role-match>
  </xsl:template>
  <xsl:template match='DocumentDef'>
    <document name='{name}' label='{label}' group='{group}'
              ed-code='{sum(.//*[@access=&apos;editable&apos;]/@id) + count(access[.=&apos;editable&apos;])}'
              sl-code='{sum(.//*[@access=&apos;selectable&apos;]/@id) + count(access[.=&apos;selectable&apos;])}'
              ro-code='{sum(.//*[@access=&apos;read-only&apos;]/@id) + count(access[.=&apos;read-only&apos;])}'>
      <xsl:attribute name='by-version'>
        <xsl:choose>
          <xsl:when test='$lightUpgrade and not($updatingRole) and not(@updating) and @updated-at'><xsl:value-of select='@updated-at'/></xsl:when>
          <xsl:otherwise><xsl:value-of select='$actualVersion'/></xsl:otherwise>
        </xsl:choose>
      </xsl:attribute>
      <xsl:if test="mapp-to-app/@purpose[.!='']">
        <xsl:attribute name='ext-purposes'>
          <xsl:for-each select="mapp-to-app/@purpose[.!='']">
            <xsl:if test='position() &gt; 1'>,</xsl:if>
            <xsl:value-of select='normalize-space(.)'/>
          </xsl:for-each>
        </xsl:attribute>
      </xsl:if>
      <xsl:copy-of select='@updating'/>
    </document>
  </xsl:template>
</xsl:stylesheet>
