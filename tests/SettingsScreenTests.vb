Imports System.IO
Imports System.Reflection

''' <summary>
''' 運用情報・資料タブから開く画面：バージョン情報、API利用設定、受入一括の表示項目
''' </summary>
Public Class SettingsScreenTests

    'メニューのボタンでモーダル画面を開き、表示中に inspect を実行する
    Private Sub OpenFromMenu(Of T As Form)(button As Func(Of frm_01_Main, Button), inspect As Action(Of T))
        ' The main menu opens these dialogs, so it stays shown until the dialog work is done and
        ' is disposed afterwards.
        Dim menu As New frm_01_Main
        Try
            menu.Show()
            ' The tab that holds the button is selected first, so the button is on the visible
            ' page when it is clicked.
            menu.TC_Main.SelectedTab = CType(button(menu).Parent, TabPage)
            WithDialog(Of T)(Sub() button(menu).PerformClick(), inspect)
        Finally
            menu.Dispose()
        End Try
    End Sub

    Private Sub Hover(c As Control)
        ' OnMouseHover is protected, so reflection raises the hover event as the pointer would,
        ' without moving the mouse.
        GetType(Control).GetMethod("OnMouseHover", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub Version_ShowsTheProductVersionAndTheHoveredAddress()
        OpenFromMenu(Of frm_Z9_Version)(Function(m) m.btn_Version,
            Sub(dlg)
                Assert.Equal(Application.ProductVersion, dlg.txt_SP_Version.Text)
                Assert.NotEqual("", dlg.txt_OS_Name.Text)
                ' The status label is empty until something is hovered; hovering the link fills it
                ' with its address.
                Assert.Equal("", dlg.StatusLabel.Text)
                Hover(dlg.txt_SP_URL)
                Assert.StartsWith("http", dlg.StatusLabel.Text)

                'リンクのクリックはブラウザ（xdg-open の代役が記録する）にアドレスを渡す
                Dim log As String = Environment.GetEnvironmentVariable("XDG_OPEN_LOG")
                ' The old log is removed first, so the wait below sees only what this click
                ' writes.
                If File.Exists(log) Then File.Delete(log)
                ' Raising OnLinkClicked on the first link runs the form's handler, which passes
                ' the address to xdg-open; the file named by XDG_OPEN_LOG receives it as a line.
                GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(
                    dlg.txt_SP_URL, {New LinkLabelLinkClickedEventArgs(dlg.txt_SP_URL.Links(0))})
                ' The launch completes outside the form's code, so messages are pumped until a
                ' whole line has reached the file, for up to 10 s.
                Assert.True(WaitFor(Function() File.Exists(log) AndAlso File.ReadAllText(log).Contains(vbLf)))
                ' The logged address must be the same one shown on hover.
                Assert.Equal(dlg.StatusLabel.Text, File.ReadAllText(log).Trim())
                dlg.btn_Quit.PerformClick()
                Assert.True(dlg.IsDisposed OrElse Not dlg.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub ApiSettings_OpensWithItsOwnerAndBackClosesIt()
        OpenFromMenu(Of Frm_KinokuniyaAPI)(Function(m) m.btn_KinokuniyaAPI,
            Sub(dlg)
                ' OwnerFormName records which form opened the API settings screen.
                Assert.Equal("frm_01_Main", dlg.OwnerFormName)
                dlg.btn_Exit.PerformClick()
                Assert.True(dlg.IsDisposed OrElse Not dlg.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub ColumnChooser_SavesTheEditedWidthsAndCancelKeepsTheFile()
        ' Each line of DgKoumoku.txt is check flag, item name, width and edited width, in
        ' Shift_JIS. The original text is written back in Finally whatever the assertions do.
        Dim file As String = Path.Combine(Application.StartupPath, "DgKoumoku.txt")
        Dim sjis = System.Text.Encoding.GetEncoding("shift_jis")
        Dim original As String = IO.File.ReadAllText(file, sjis)
        Try
            'キャンセル：ファイルはそのまま、PpBlCancel は True
            OpenFromMenu(Of Frm_Etc_UkeireIkkatsu)(Function(m) m.btn_UkeireIkkatsu,
                Sub(dlg)
                    ' The table is edited and then cancelled; the file must stay unchanged, and
                    ' PpBlCancel tells the caller the screen was cancelled.
                    dlg.PpDtKoumoku.Rows(1)("幅変更") = "999"
                    dlg.BtnCancel.PerformClick()
                    Assert.True(dlg.PpBlCancel)
                End Sub)
            Assert.Equal(original, IO.File.ReadAllText(file, sjis))

            '全てはずす（先頭行は残る）、幅変更を編集欄に入力し（数字でないものは 0 になる）、変更で保存
            OpenFromMenu(Of Frm_Etc_UkeireIkkatsu)(Function(m) m.btn_UkeireIkkatsu,
                Sub(dlg)
                    ' Unchecking all leaves the first row checked, as the assertions on the saved
                    ' lines below expect.
                    dlg.BtnUnCk.PerformClick()
                    Dim g = dlg.DgKoumoku
                    ' Column 3 is the edited width; row 1 gets "150" and row 6 gets the
                    ' non-numeric "ab".
                    For Each typed In {(1, "150"), (6, "ab")}
                        g.CurrentCell = g(3, typed.Item1)
                        g.EditingControl.Text = typed.Item2
                    Next
                    ' Moving the current cell commits row 6's edit, and the non-numeric text is
                    ' stored as "0".
                    g.CurrentCell = g(3, 4)
                    Assert.Equal("0", CStr(g(3, 6).Value))
                    dlg.BtnHozon.PerformClick()
                End Sub)
            Dim lines = IO.File.ReadAllLines(file, sjis)
            Assert.StartsWith("True,", lines(0))
            ' Row 1 keeps its width of 120 and saves 150 as the edited width; row 6 saves 0 in
            ' place of "ab".
            Assert.Equal("False,ISBN,120,150", lines(1))
            Assert.Equal("False,副書名,150,0", lines(6))
            Assert.All(lines.Skip(1), Sub(l) Assert.StartsWith("False,", l))

            '全てチェック
            OpenFromMenu(Of Frm_Etc_UkeireIkkatsu)(Function(m) m.btn_UkeireIkkatsu,
                Sub(dlg)
                    dlg.BtnCk.PerformClick()
                    dlg.BtnHozon.PerformClick()
                End Sub)
            ' Checking all sets every line, including the first, to True.
            Assert.All(IO.File.ReadAllLines(file, sjis), Sub(l) Assert.StartsWith("True,", l))
        Finally
            IO.File.WriteAllText(file, original, sjis)
        End Try
    End Sub

End Class
