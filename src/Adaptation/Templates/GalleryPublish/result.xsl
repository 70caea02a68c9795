<?xml version="1.0" encoding="utf-8"?>
<!-- The gallery search result (root/file: id, name, type) as a list: thumbnail Presentations/Thumbnails/<id>.gif; a workbook links to its web page Presentations/MHTFiles/<name>.mht and to Presentations/<name>.xls. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" omit-xml-declaration="yes" />
  <xsl:template match="/root">
    <p class="count"><xsl:value-of select="count(file)" /> presentations</p>
    <xsl:for-each select="file">
      <div class="item">
        <img src="Presentations/Thumbnails/{id}.gif" alt="" width="75" height="75" />
        <xsl:choose>
          <xsl:when test="type = 'b' or type = 'v'"><xsl:value-of select="name" /></xsl:when>
          <xsl:otherwise>
            <a href="Presentations/MHTFiles/{name}.mht"><xsl:value-of select="name" /></a>
            <a class="workbook" href="Presentations/{name}.xls">xls</a>
          </xsl:otherwise>
        </xsl:choose>
      </div>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
