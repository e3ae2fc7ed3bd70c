// SQLite：識別子は " で囲む
const C_SQL_QUOTE_S = '"';
const C_SQL_QUOTE_E = '"';
const C_SQL_QUOTE_ALWAYS = true;
