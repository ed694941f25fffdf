''' <summary>
''' メインメニュー：タブごとに各画面を開くボタンを置く
''' </summary>
Public Class frm_01_Main

    '受入
    Private Sub btn_Ukeire_Click(sender As Object, e As EventArgs) Handles btn_Ukeire.Click
        Dim NForm As New frm_12_Ukeire

        ' The intake form joins the same MDI container as this menu. Show returns at once, so both
        ' forms stay open.
        NForm.MdiParent = Me.MdiParent
        NForm.Show()
    End Sub

    '受入一括の表示項目（DgKoumoku.txt を読み込んで渡す）
    Private Sub btn_UkeireIkkatsu_Click(sender As Object, e As EventArgs) Handles btn_UkeireIkkatsu.Click
        Dim DtKoumoku As New DataTable
        Dim StrItem() As String

        ' The four columns take the four comma-separated fields of each line in DgKoumoku.txt, in
        ' the same order.
        DtKoumoku.Columns.Add("CK", GetType(Boolean))
        DtKoumoku.Columns.Add("項目名", GetType(String))
        DtKoumoku.Columns.Add("幅", GetType(String))
        DtKoumoku.Columns.Add("幅変更", GetType(String))

        ' The file is read as Shift_JIS from the program folder. If the file is missing, this
        ' throws before any dialog opens.
        For Each Strline As String In IO.File.ReadAllLines(Application.StartupPath & "\DgKoumoku.txt", System.Text.Encoding.GetEncoding("shift_jis"))
            StrItem = Strline.Split(","c)
            ' Lines that do not split into exactly four fields are skipped. The first field must
            ' convert with CBool, or the loop throws.
            If StrItem.Length = 4 Then
                DtKoumoku.Rows.Add(CBool(StrItem(0)), StrItem(1), StrItem(2), StrItem(3))
            End If
        Next

        Dim NForm As New Frm_Etc_UkeireIkkatsu
        NForm.PpDtKoumoku = DtKoumoku
        ' ShowDialog blocks this menu until the dialog closes.
        NForm.ShowDialog()
    End Sub

    '紀伊国屋書店（API）利用設定
    Private Sub btn_KinokuniyaAPI_Click(sender As Object, e As EventArgs) Handles btn_KinokuniyaAPI.Click
        Dim NForm As New Frm_KinokuniyaAPI

        NForm.OwnerFormName = Me.Name
        NForm.ShowDialog()
    End Sub

    'バージョン情報
    Private Sub btn_Version_Click(sender As Object, e As EventArgs) Handles btn_Version.Click
        Dim NForm As New frm_Z9_Version

        NForm.ShowDialog()
    End Sub

End Class
