<?xml version="1.0" encoding="utf-8"?>
<!-- トリガーページ（entity_trig/<ID>.<トリガーID>.html）：id="trigger" の中身は repHTML が SQL に置き換える。
     triggername / triggercomment は HTML エンコード済みの文字列で届く -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:variable name="lo" select="'abcdefghijklmnopqrstuvwxyz'"/>
  <xsl:variable name="up" select="'ABCDEFGHIJKLMNOPQRSTUVWXYZ'"/>
  <xsl:template match="/triggerinfosub">
    <xsl:variable name="h" select="header"/>
    <xsl:variable name="u" select="translate($h/tableid, $lo, $up)"/>
    <html>
      <head>
        <title><xsl:value-of select="$h/triggerid"/></title>
        <link rel="stylesheet" href="../css/define.css"/>
      </head>
      <body>
        <h1><xsl:value-of select="$h/triggerid"/> トリガー</h1>
        <table class="info">
          <tr><th>トリガー名</th><td><xsl:value-of select="$h/triggername" disable-output-escaping="yes"/></td>
            <th>テーブル</th><td><a href="../entity/{$u}.html"><xsl:value-of select="$h/tableid"/></a></td></tr>
          <tr><th>イベント</th><td><xsl:value-of select="$h/eventname"/></td>
            <th>タイミング</th><td><xsl:value-of select="$h/timing"/></td></tr>
          <tr><th>コメント</th><td colspan="3"><xsl:value-of select="$h/triggercomment" disable-output-escaping="yes"/></td></tr>
        </table>
        <p class="nav"><a href="{$u}.html">トリガー一覧へ</a></p>
        <pre id="trigger"></pre>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
