<?xml version="1.0" encoding="utf-8"?>
<!-- ビューSQLページ（entity_view/<ID>.html）：id="view" の中身は repHTML が SQL（予約語・テーブルリンク付き）に置き換える -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:template match="/viewinfo">
    <xsl:variable name="h" select="header"/>
    <html>
      <head>
        <title><xsl:value-of select="$h/tableid"/></title>
        <link rel="stylesheet" href="../css/define.css"/>
      </head>
      <body>
        <h1><xsl:value-of select="$h/tablename"/><xsl:if test="$h/tablename != $h/tableid"> (<xsl:value-of select="$h/tableid"/>)</xsl:if> ビューSQL</h1>
        <table class="info">
          <tr><th>スキーマ</th><td><xsl:value-of select="$h/schema[. != 'XXXXXX']"/></td>
            <th>タグ</th><td><xsl:value-of select="$h/tag[. != 'XXXXXX']"/></td>
            <th>版</th><td><xsl:value-of select="$h/defineVer"/></td></tr>
          <tr><th>コメント</th><td colspan="5"><xsl:value-of select="$h/tablecomment[. != 'XXXXXX']"/></td></tr>
        </table>
        <p class="nav"><a href="../entity/{translate($h/tableid, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ')}.html">テーブル定義へ</a></p>
        <pre id="view"></pre>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
