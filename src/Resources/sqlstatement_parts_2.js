// PostgreSQL：小文字の英数字だけの識別子はそのまま、それ以外（大文字・記号を含む）は " で囲む
function sqlQuote(id) { return /^[a-z_][a-z0-9_$]*$/.test(id) ? id : '"' + id + '"'; }
