<?xml version="1.0" encoding="utf-8"?>
<!-- インデックスページ（entity_idx/<ID>.html） -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:template match="/indexinfo">
    <xsl:variable name="h" select="header"/>
    <html>
      <head>
        <title><xsl:value-of select="$h/tableid"/></title>
        <link rel="stylesheet" href="../css/define.css"/>
      </head>
      <body>
        <h1><xsl:value-of select="$h/tablename"/><xsl:if test="$h/tablename != $h/tableid"> (<xsl:value-of select="$h/tableid"/>)</xsl:if> インデックス</h1>
        <p class="nav"><a href="../entity/{translate($h/tableid, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ')}.html">テーブル定義へ</a></p>
        <table class="list">
          <tr><th>インデックス名</th><th>ユニーク</th><th>No</th><th>項目ID</th><th>項目名</th></tr>
          <xsl:for-each select="details/detail">
            <tr>
              <td><xsl:value-of select="indexid"/></td>
              <td><xsl:if test="uniq = '1'">○</xsl:if></td>
              <td><xsl:value-of select="no"/></td>
              <td><xsl:value-of select="id"/></td>
              <td><xsl:value-of select="name"/></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
