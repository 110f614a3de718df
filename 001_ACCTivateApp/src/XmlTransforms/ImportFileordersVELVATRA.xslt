<?xml version="1.0" encoding="UTF-8"?>
<!-- Store transform of the File web store for its orders download. The file the File connector reads
     is already the store XML that the template's match and select XPaths read, so every node is
     copied through unchanged. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="@*|node()">
    <xsl:copy>
      <xsl:apply-templates select="@*|node()"/>
    </xsl:copy>
  </xsl:template>
</xsl:stylesheet>
