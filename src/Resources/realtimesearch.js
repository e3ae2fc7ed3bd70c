// 検索欄に入力するたびに一覧を絞り込む。対象は js/tables.js と js/data.js の各レコード（先頭の番号で一覧の行と対応）
(function () {
  var texts = {};

  function addRecord(rec) {
    var no = rec.substring(0, rec.indexOf(','));
    texts[no] = (texts[no] || '') + ' ' + decodeField(rec).toLowerCase();
  }

  // 空白区切りの語をすべて含む行だけを表示
  function filter() {
    var words = document.getElementById('search').value.toLowerCase().split(/\s+/).filter(Boolean);
    var items = document.querySelectorAll('#list li');
    var shown = 0;
    for (var i = 0; i < items.length; i++) {
      var text = texts[items[i].getAttribute('data-no')] || '';
      var hit = words.every(function (w) { return text.indexOf(w) >= 0; });
      items[i].style.display = hit ? '' : 'none';
      if (hit) shown++;
    }
    document.getElementById('count').textContent = shown + ' / ' + items.length + ' 件';
  }

  window.addEventListener('DOMContentLoaded', function () {
    tables.slice(1).forEach(addRecord);
    useTables.slice(1).forEach(addRecord);
    dat.slice(1).forEach(addRecord);
    document.getElementById('search').addEventListener('input', filter);
    filter();
  });
})();
