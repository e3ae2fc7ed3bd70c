<?xml version="1.0" encoding="utf-8"?>
<!-- トリガー一覧ページ（entity_trig/<ID>.html）：各トリガーのページは <ID>.<トリガーID>.html -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:variable name="lo" select="'abcdefghijklmnopqrstuvwxyz'"/>
  <xsl:variable name="up" select="'ABCDEFGHIJKLMNOPQRSTUVWXYZ'"/>
  <xsl:template match="/triggerinfo">
    <xsl:variable name="h" select="header"/>
    <xsl:variable name="u" select="translate($h/tableid, $lo, $up)"/>
    <html>
      <head>
        <title><xsl:value-of select="$h/tableid"/></title>
        <link rel="stylesheet" href="../css/define.css"/>
      </head>
      <body>
        <h1><xsl:value-of select="$h/tablename"/><xsl:if test="$h/tablename != $h/tableid"> (<xsl:value-of select="$h/tableid"/>)</xsl:if> トリガー</h1>
        <p class="nav"><a href="../entity/{$u}.html">テーブル定義へ</a></p>
        <table class="list">
          <tr><th>トリガーID</th><th>イベント</th></tr>
          <xsl:for-each select="details/detail">
            <tr>
              <td><a href="{$u}.{translate(triggerid, $lo, $up)}.html"><xsl:value-of select="triggerid"/></a></td>
              <td><xsl:value-of select="eventname"/></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
