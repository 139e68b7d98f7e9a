<?xml version="1.0" encoding="utf-8"?>
<!-- One news index page (ZH) for the category wProductCategory of NEWSINDEX.xml. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8"/>
  <xsl:param name="wProductCategory"/>
  <xsl:param name="wCategories"/>
  <xsl:param name="wWidth1"/>
  <xsl:template match="/BOOK">
    <html lang="zh">
      <head><title><xsl:value-of select="@zh_title"/></title></head>
      <body>
        <h1><xsl:value-of select="@zh_title"/></h1>
        <ul>
          <xsl:for-each select="Category/CategoryItem">
            <li><a href="ZH_NEWS_{translate(@id_c, ' ', '_')}.html"><xsl:value-of select="@ZH_CATEGORY"/></a></li>
          </xsl:for-each>
        </ul>
        <h2><xsl:value-of select="Category/CategoryItem[@id_c=$wProductCategory]/@ZH_CATEGORY"/></h2>
        <ul>
          <xsl:for-each select="Section/ProductCategory[@CategoryID=$wProductCategory]/Chapter">
            <li><xsl:value-of select="@Update"/><xsl:text> </xsl:text><a href="{@NEWSFILE}"><xsl:value-of select="@zh_title"/></a></li>
          </xsl:for-each>
        </ul>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
