// Oracle：英数字だけの識別子はそのまま（大文字として扱われる）、記号を含むものは " で囲む
function sqlQuote(id) { return /^[A-Za-z][A-Za-z0-9_$#]*$/.test(id) ? id : '"' + id + '"'; }
