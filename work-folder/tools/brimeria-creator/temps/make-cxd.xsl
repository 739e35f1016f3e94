<?xml version='1.0' encoding='utf-8'?>
<xsl:stylesheet version='1.0' xmlns:xsl='http://www.w3.org/1999/XSL/Transform'>
  <!-- brimeria-creator: the brimeria definition of one item (the table-detail the tool gathers: the
       item's x_item_shared document, its table settings, its branch) as the request that saves it,
       settings of type brimeria.page under the item's id. With makePageForNode the page lists the
       items of the branch too. The tool sets the parameters it is given as brimeria-params. -->
  <xsl:output method='xml' encoding='utf-8'/>
  <xsl:param name='makePageForNode' select='false()'/>
  <xsl:template match='/table-detail'>
    <request>
      <save-settings tb-id='{@id}' type='brimeria.page'>
        <page id='{@id}' name='{x_item_shared/general/system_name}' label='{x_item_shared/general/display_label}' type='{x_item_shared/general/item_type}'>
          <xsl:for-each select='table-file/table[1]'>
            <table doc-type='{@doc-type}'>
              <xsl:for-each select='select[1]/columns/column[@id-label and not(@discarted=&apos;true&apos;)]'>
                <column name='{@id-label}' label='{@col-label}' width='{@width}'/>
              </xsl:for-each>
            </table>
          </xsl:for-each>
          <xsl:if test="string($makePageForNode)='true()'">
            <xsl:for-each select='branch-items//row'>
              <item id='{@id}' name='{@name}' label='{@label}' type='{@type}'/>
            </xsl:for-each>
          </xsl:if>
        </page>
      </save-settings>
    </request>
  </xsl:template>
</xsl:stylesheet>
