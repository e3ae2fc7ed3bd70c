' TODO 一時的なビルド用の仮関数（各担当が正しい場所に実装して、このファイルを削除する）
Module modPending
End Module
