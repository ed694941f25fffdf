''' <summary>
''' TooliData取込み（書誌データ検索の TooliData取込み ボタンから開く）
''' </summary>
Public Class frm_Tooli

    Private Sub btn_Quit_Click(sender As System.Object, e As System.EventArgs) Handles btn_Quit.Click
        Close()
    End Sub

End Class
