<?xml version="1.0" encoding="utf-8"?>
<!-- One manual book page (ZH) for the category wProductCategory of JalvotecMMMainINDEX.xml. -->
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
          <xsl:for-each select="Section/ProductCategory">
            <li><a href="ZH_{translate(@CategoryID, ' ', '_')}.html"><xsl:value-of select="@zh_title"/></a></li>
          </xsl:for-each>
        </ul>
        <xsl:for-each select="Section/ProductCategory[@CategoryID=$wProductCategory]">
          <h2><xsl:value-of select="@zh_title"/></h2>
          <ul>
            <xsl:for-each select="JalvotecBookCode">
              <li><a href="{@id_b}/{@id_b}@INDEX.xml"><xsl:value-of select="@zh_title"/></a><xsl:text> </xsl:text><xsl:value-of select="@LANG"/></li>
            </xsl:for-each>
          </ul>
        </xsl:for-each>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
