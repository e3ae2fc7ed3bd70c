// Oracle：英数字以外を含む識別子だけ " で囲む（囲むと大文字・小文字が区別されるため）
const C_SQL_QUOTE_S = '"';
const C_SQL_QUOTE_E = '"';
const C_SQL_QUOTE_ALWAYS = false;
