''' <summary>
''' Form whose only shown behavior is closing itself when the exit button is clicked.
''' </summary>
Public Class Frm_KinokuniyaAPI
    Public Property OwnerFormName As String

    '戻る
    Private Sub btn_Exit_Click(sender As Object, e As EventArgs) Handles btn_Exit.Click
        Close()
    End Sub
End Class
