<?xml version="1.0" encoding="utf-8"?>
<!-- 関数・プロシージャページ（db_src/<ID>.html）：id="srcheader" / id="src" の中身は repHTML がソースに置き換える -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:template match="/srcinfo">
    <xsl:variable name="h" select="header"/>
    <html>
      <head>
        <title><xsl:value-of select="$h/srcid"/></title>
        <link rel="stylesheet" href="../css/define.css"/>
      </head>
      <body>
        <h1><xsl:value-of select="$h/srcname"/><xsl:if test="$h/srcname != $h/srcid"> (<xsl:value-of select="$h/srcid"/>)</xsl:if></h1>
        <table class="info">
          <tr><th>種類</th><td><xsl:value-of select="$h/objname"/></td>
            <th>スキーマ</th><td><xsl:value-of select="$h/schema[. != 'XXXXXX']"/></td>
            <th>タグ</th><td><xsl:value-of select="$h/tag[. != 'XXXXXX']"/></td>
            <th>版</th><td><xsl:value-of select="$h/defineVer"/></td></tr>
          <tr><th>コメント</th><td colspan="7"><xsl:value-of select="$h/srccomment[. != 'XXXXXX']"/></td></tr>
        </table>
        <pre id="srcheader"></pre>
        <pre id="src"></pre>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
