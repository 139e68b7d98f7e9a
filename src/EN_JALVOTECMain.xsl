<?xml version="1.0" encoding="utf-8"?>
<!-- One parts list page (EN) for the category wProductCategory and the series wSeriesID of JalvotecMainINDEX.xml. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8"/>
  <xsl:param name="wProductCategory"/>
  <xsl:param name="wSeriesID"/>
  <xsl:param name="wWidth1"/>
  <xsl:template match="/BOOK">
    <xsl:variable name="category" select="ProductCategory[@CategoryID=$wProductCategory]"/>
    <xsl:variable name="series" select="$category/Series[@SeriesID=$wSeriesID]"/>
    <html lang="en">
      <head><title><xsl:value-of select="@en_title"/></title></head>
      <body>
        <h1><xsl:value-of select="@en_title"/></h1>
        <h2><xsl:value-of select="Category/CategoryItem[@id_c=$wProductCategory]/@EN_CATEGORY"/></h2>
        <ul>
          <xsl:for-each select="$category/Series">
            <li><a href="EN_{translate(../@CategoryID, ' ', '_')}_{translate(@SeriesID, ' ', '_')}.html"><xsl:value-of select="@en_title"/></a></li>
          </xsl:for-each>
        </ul>
        <h3><xsl:value-of select="$series/@en_title"/></h3>
        <xsl:for-each select="$series/MODEL">
          <h4><xsl:value-of select="@en_title"/></h4>
          <ul>
            <xsl:for-each select="BookCode">
              <li><a href="{@id_b}/"><xsl:value-of select="@en_title"/></a><xsl:text> </xsl:text><xsl:value-of select="@EN_SNO"/><xsl:text> </xsl:text><xsl:value-of select="@EN_Published"/></li>
            </xsl:for-each>
          </ul>
        </xsl:for-each>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
