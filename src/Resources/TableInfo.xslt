<?xml version="1.0" encoding="utf-8"?>
<!-- テーブル定義ページ（entity/<ID>.html）：項目・キー・インデックス・外部キー・使用ビュー・トリガー・コード一覧・SELECT 文 -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:variable name="lo" select="'abcdefghijklmnopqrstuvwxyz'"/>
  <xsl:variable name="up" select="'ABCDEFGHIJKLMNOPQRSTUVWXYZ'"/>
  <xsl:template match="/tableinfo">
    <xsl:variable name="h" select="header"/>
    <xsl:variable name="u" select="translate($h/tableid, $lo, $up)"/>
    <html>
      <head>
        <title><xsl:value-of select="$h/tableid"/></title>
        <link rel="stylesheet" href="../css/define.css"/>
      </head>
      <body>
        <h1><xsl:value-of select="$h/tablename"/><xsl:if test="$h/tablename != $h/tableid"> (<xsl:value-of select="$h/tableid"/>)</xsl:if></h1>
        <table class="info">
          <tr><th>スキーマ</th><td><xsl:value-of select="$h/schema[. != 'XXXXXX']"/></td>
            <th>タグ</th><td><xsl:value-of select="$h/tag[. != 'XXXXXX']"/></td>
            <th>版</th><td><xsl:value-of select="$h/defineVer"/></td></tr>
          <tr><th>コメント</th><td colspan="5"><xsl:value-of select="$h/tablecomment[. != 'XXXXXX']"/></td></tr>
          <xsl:if test="$h/primarykeyid != ''"><tr><th>主キー</th><td colspan="5"><xsl:value-of select="$h/primarykeyid"/></td></tr></xsl:if>
        </table>
        <xsl:if test="contains(concat($h/exist_idx, $h/exist_fk, $h/exist_view, $h/exist_tr), '1')">
          <p class="nav">
            <xsl:if test="$h/exist_idx = '1'"><a href="../entity_idx/{$u}.html">インデックス</a> </xsl:if>
            <xsl:if test="$h/exist_fk = '1'"><a href="../entity_fk/{$u}.html">外部キー</a> </xsl:if>
            <xsl:if test="$h/exist_view = '1'"><a href="../entity_view/{$u}.html">ビューSQL</a> </xsl:if>
            <xsl:if test="$h/exist_tr = '1'"><a href="../entity_trig/{$u}.html">トリガー</a></xsl:if>
          </p>
        </xsl:if>
        <h2>項目</h2>
        <table class="list">
          <tr><th>No</th><th>項目名</th><th>項目ID</th><th>型</th><th>PK</th><th>NULL</th><th>既定値</th><th>コメント</th><th>結合</th><th>コード</th></tr>
          <xsl:for-each select="details/detail">
            <tr>
              <td><xsl:value-of select="no"/></td>
              <td><xsl:value-of select="name"/></td>
              <td class="colid"><xsl:value-of select="id"/></td>
              <td><xsl:value-of select="type"/></td>
              <td class="pk"><xsl:value-of select="pk"/></td>
              <td><xsl:value-of select="null"/></td>
              <td><xsl:value-of select="defval"/></td>
              <td><xsl:value-of select="comment"/></td>
              <td><xsl:value-of select="coloutjoin"/></td>
              <td>
                <xsl:for-each select="coldefines/coldefine[coldef_id != 'XXXXXX']">
                  <a href="../other/CodeInfo.html#{coldef_id}"><xsl:value-of select="coldef_id"/></a>&#160;<xsl:value-of select="coldef_title"/>
                  <xsl:for-each select="coldef_details/coldef_detail"><br/><xsl:value-of select="coldef_detail_id"/>: <xsl:value-of select="coldef_detail_name"/></xsl:for-each>
                </xsl:for-each>
              </td>
            </tr>
          </xsl:for-each>
        </table>
        <xsl:if test="indexinfo/detailI">
          <h2>インデックス</h2>
          <table class="list">
            <tr><th>インデックス名</th><th>ユニーク</th><th>項目ID</th></tr>
            <xsl:for-each select="indexinfo/detailI">
              <tr><td><xsl:value-of select="indexid"/></td><td><xsl:if test="uniq = '1'">○</xsl:if></td><td><xsl:value-of select="id"/></td></tr>
            </xsl:for-each>
          </table>
        </xsl:if>
        <xsl:if test="foreignkeyinfo/detailF">
          <h2>外部キー</h2>
          <table class="list">
            <tr><th>外部キー名</th><th>方向</th><th>参照元</th><th>参照先</th><th>削除時</th><th>更新時</th></tr>
            <xsl:for-each select="foreignkeyinfo/detailF">
              <tr>
                <td><xsl:value-of select="foreignkeyid"/></td>
                <td><xsl:choose><xsl:when test="refrev = '1'">被参照</xsl:when><xsl:otherwise>参照</xsl:otherwise></xsl:choose></td>
                <td><xsl:value-of select="d_tableid"/>.<xsl:value-of select="d_id"/></td>
                <td><xsl:value-of select="d_reftableid"/>.<xsl:value-of select="d_refid"/></td>
                <td><xsl:value-of select="deleterule"/></td>
                <td><xsl:value-of select="updaterule"/></td>
              </tr>
            </xsl:for-each>
          </table>
        </xsl:if>
        <xsl:if test="viewinfo/detailV">
          <h2>使用しているビュー</h2>
          <table class="list">
            <tr><th>ビューID</th><th>ビュー名</th><th>SQL</th></tr>
            <xsl:for-each select="viewinfo/detailV">
              <tr>
                <td><a href="../entity/{translate(viewid, $lo, $up)}.html"><xsl:value-of select="viewid"/></a></td>
                <td><xsl:value-of select="viewname"/></td>
                <td><a href="../entity_view/{translate(viewid, $lo, $up)}.html">ビューSQL</a></td>
              </tr>
            </xsl:for-each>
          </table>
        </xsl:if>
        <xsl:if test="triggerinfo/detailT">
          <h2>トリガー</h2>
          <table class="list">
            <tr><th>トリガーID</th><th>トリガー名</th></tr>
            <xsl:for-each select="triggerinfo/detailT">
              <tr>
                <td><a href="../entity_trig/{$u}.{translate(triggerid, $lo, $up)}.html"><xsl:value-of select="triggerid"/></a></td>
                <td><xsl:value-of select="triggername" disable-output-escaping="yes"/></td>
              </tr>
            </xsl:for-each>
          </table>
        </xsl:if>
        <xsl:if test="details/detail">
          <h2>SELECT 文</h2>
          <pre id="sqlstatement" data-table="{$h/tableid}" data-schema="{$h/schema[. != 'XXXXXX']}"></pre>
          <script src="../js/sqlstatement_parts.js"></script>
          <script src="../js/sql_reserved.js"></script>
          <script src="../js/sqlstatement.js"></script>
        </xsl:if>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
