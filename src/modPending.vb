' TODO 一時的なビルド用の仮関数（各担当が正しい場所に実装して、このファイルを削除する）
Module modPending
End Module
Partial Class frmSettings
    Private Sub cmbDBType_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub
End Class
