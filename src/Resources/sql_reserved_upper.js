// SQL 文の予約語は大文字
const C_SQL_WORDS = { select: 'SELECT', from: 'FROM' };
