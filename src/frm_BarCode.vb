''' <summary>
''' CD設定（書誌データ検索の CD設定 ボタンから開く）
''' </summary>
Public Class frm_BarCode

    '呼び出し元フォーム名
    Public Property OwnerFormName As String

    Private Sub btn_Quit_Click(sender As System.Object, e As System.EventArgs) Handles btn_Quit.Click
        Close()
    End Sub

End Class
