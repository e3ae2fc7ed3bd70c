// テーブル定義ページ：項目一覧（td.colid）から SELECT 文を作って #sqlstatement に表示する。
// 識別子の囲み（sqlQuote）は js/sqlstatement_parts.js（DB ごと）、予約語の大文字・小文字は js/sql_reserved.js
window.addEventListener('DOMContentLoaded', function () {
  var pre = document.getElementById('sqlstatement');

  function html(s) {
    return s.replace(/&/g, '&amp;').replace(/</g, '&lt;').replace(/>/g, '&gt;');
  }
  function word(w) {
    return '<span class="reserved">' + C_SQL_WORDS[w] + '</span>';
  }

  var cols = [];
  var cells = document.querySelectorAll('td.colid');
  for (var i = 0; i < cells.length; i++) cols.push('    ' + html(sqlQuote(cells[i].textContent)));
  var table = sqlQuote(pre.getAttribute('data-table'));
  var schema = pre.getAttribute('data-schema');
  if (schema) table = sqlQuote(schema) + '.' + table;
  pre.innerHTML = word('select') + '\n' + cols.join(',\n') + '\n' + word('from') + '\n    ' + html(table) + ';';
});
