// SQL 文の予約語は小文字
const C_SQL_WORDS = { select: 'select', from: 'from' };
