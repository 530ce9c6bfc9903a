<?xml version="1.0" encoding="UTF-8"?>
<!-- Stylesheet the XML EEPROM backup (ctrlEE) links to; the original is not among the sources: a table of each EEPROM's fields. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/EEPROMS">
    <html><body><h3><xsl:value-of select="AppName"/></h3>
      <xsl:for-each select="EEPROM"><table border="1"><caption><xsl:value-of select="ID"/></caption>
        <xsl:for-each select="Field"><tr><td><xsl:value-of select="Name"/></td><td><xsl:value-of select="Write"/></td><td><xsl:value-of select="Read"/></td></tr></xsl:for-each>
      </table></xsl:for-each>
    </body></html>
  </xsl:template>
</xsl:stylesheet>
