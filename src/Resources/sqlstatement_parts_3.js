// SQLite：識別子は " で囲む
function sqlQuote(id) { return '"' + id + '"'; }
