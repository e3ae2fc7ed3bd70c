<?xml version="1.0" encoding="utf-8"?>
<!-- 外部キーページ（entity_fk/<ID>.html）：出力対象のテーブル（exctab/excreftab = 0）はリンク -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:variable name="lo" select="'abcdefghijklmnopqrstuvwxyz'"/>
  <xsl:variable name="up" select="'ABCDEFGHIJKLMNOPQRSTUVWXYZ'"/>
  <xsl:template match="/foreignkeyinfo">
    <xsl:variable name="h" select="header"/>
    <html>
      <head>
        <title><xsl:value-of select="$h/tableid"/></title>
        <link rel="stylesheet" href="../css/define.css"/>
      </head>
      <body>
        <h1><xsl:value-of select="$h/tablename"/><xsl:if test="$h/tablename != $h/tableid"> (<xsl:value-of select="$h/tableid"/>)</xsl:if> 外部キー</h1>
        <p class="nav"><a href="../entity/{translate($h/tableid, $lo, $up)}.html">テーブル定義へ</a></p>
        <table class="list">
          <tr><th>外部キー名</th><th>方向</th><th>No</th><th>参照元テーブル</th><th>参照元項目</th><th>参照先テーブル</th><th>参照先項目</th><th>削除時</th><th>更新時</th></tr>
          <xsl:for-each select="details/detail">
            <tr>
              <td><xsl:value-of select="foreignkeyid"/></td>
              <td><xsl:choose><xsl:when test="refrev = '1'">被参照</xsl:when><xsl:otherwise>参照</xsl:otherwise></xsl:choose></td>
              <td><xsl:value-of select="no"/></td>
              <td>
                <xsl:choose>
                  <xsl:when test="exctab = '0'"><a href="../entity/{translate(d_tableid, $lo, $up)}.html"><xsl:value-of select="d_tableid"/></a></xsl:when>
                  <xsl:otherwise><xsl:value-of select="d_tableid"/></xsl:otherwise>
                </xsl:choose>
              </td>
              <td><xsl:value-of select="d_id"/></td>
              <td>
                <xsl:choose>
                  <xsl:when test="excreftab = '0'"><a href="../entity/{translate(d_reftableid, $lo, $up)}.html"><xsl:value-of select="d_reftableid"/></a></xsl:when>
                  <xsl:otherwise><xsl:value-of select="d_reftableid"/></xsl:otherwise>
                </xsl:choose>
              </td>
              <td><xsl:value-of select="d_refid"/></td>
              <td><xsl:value-of select="deleterule"/></td>
              <td><xsl:value-of select="updaterule"/></td>
            </tr>
          </xsl:for-each>
        </table>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
