<?xml version="1.0" encoding="utf-8"?>
<!-- コード一覧ページ（other/CodeInfo.html）：コードごとに先頭行へ id（テーブル定義ページからのリンク先） -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:template match="/codeinfo">
    <html>
      <head>
        <title>コード一覧</title>
        <link rel="stylesheet" href="../css/define.css"/>
      </head>
      <body>
        <h1>コード一覧</h1>
        <table class="list">
          <tr><th>コードID</th><th>コード名</th><th>使用テーブル</th><th>値</th><th>値の名称</th></tr>
          <xsl:for-each select="details/detail">
            <tr>
              <xsl:if test="no = '1'">
                <td id="{codeid}" rowspan="{colcnt}"><xsl:value-of select="codeid"/></td>
                <td rowspan="{colcnt}"><xsl:value-of select="codename"/></td>
                <td rowspan="{colcnt}"><xsl:value-of select="tablelist"/></td>
              </xsl:if>
              <td><xsl:value-of select="value"/></td>
              <td><xsl:value-of select="valuename"/></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
