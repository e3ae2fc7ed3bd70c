// 一覧画面（index.html）の共通処理：js/tables.js の一覧表示、ロゴ・タイトル・DB 情報、フッターの余白（footerH）

// tables.js / data.js の値は HTML エンコード済みで、カンマは [comma]
function decodeField(s) {
  var t = document.createElement('textarea');
  t.innerHTML = s.split('[comma]').join(',');
  return t.value;
}

var C_OBJ_TYPE = { 1: 'テーブル', 2: 'シノニム', 3: 'ビュー', 4: 'シノニム', 5: 'マテビュー', 6: 'シノニム',
  10: '関数', 11: 'プロシージャ', 12: 'パッケージ', 14: 'シーケンス' };

// ページのファイル名はオブジェクトIDの大文字。関数・プロシージャ等（10 以上）は db_src
function pageUrl(id, typeNo) {
  return (typeNo >= 10 ? 'db_src/' : 'entity/') + encodeURIComponent(id.toUpperCase()) + '.html?' + C_CACHE_BUST;
}

function addSpan(a, cls, text) {
  var s = document.createElement('span');
  s.className = cls;
  s.textContent = text;
  a.appendChild(s);
}

window.addEventListener('DOMContentLoaded', function () {
  document.getElementById('wrap').style.bottom = footerH + 'px';
  var footer = document.getElementById('footer');
  if (footer) footer.style.height = footerH + 'px';

  document.getElementById('title').textContent = document.title;
  var logo = document.getElementById('logo');
  if (C_LOGO_PIC_FILE !== '') logo.src = 'images/' + C_LOGO_PIC_FILE + '?' + C_CACHE_BUST;
  else logo.style.display = 'none';
  document.getElementById('dbinfo').textContent = [C_DB_NAME, C_DB_VER, C_DB_ID, C_SCHEMA_ID].join(' ');

  // レコード：番号,ID,名前,コメント,タグ,スキーマ,種類番号,
  var ul = document.getElementById('list');
  for (var i = 1; i < tables.length; i++) {
    var f = tables[i].split(',');
    var id = decodeField(f[1]), name = decodeField(f[2]), comment = decodeField(f[3]);
    var li = document.createElement('li');
    var a = document.createElement('a');
    li.setAttribute('data-no', f[0]);
    a.href = pageUrl(id, Number(f[6]));
    a.target = 'main';
    addSpan(a, 'ltype', C_OBJ_TYPE[f[6]] || '');
    addSpan(a, 'lid', id);
    if (name !== id) addSpan(a, 'lname', name);
    if (comment !== '') addSpan(a, 'lcomment', comment);
    li.appendChild(a);
    ul.appendChild(li);
  }
});
