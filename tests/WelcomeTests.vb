Imports System.IO

''' <summary>
''' ようこそ画面：日付とお知らせ、次へ、終了時の自動バックアップ
''' </summary>
Public Class WelcomeTests

    'MDIコンテナの中にようこそ画面を表示する（起動処理と同じ組み立て）
    Private Function ShowWelcome(ByRef container As Form) As Frm_00_Main
        ' Disposing the container also disposes the welcome form, which is its MDI child.
        container = New Form With {.IsMdiContainer = True}
        Dim welcome As New Frm_00_Main With {.MdiParent = container}
        container.Show()
        welcome.Show()
        ' DoEvents lets the welcome form finish loading its labels before they are read.
        Application.DoEvents()
        Return welcome
    End Function

    <Fact>
    Public Sub Welcome_ShowsTodayAndScrollsTheNotices()
        Dim container As Form = Nothing
        Dim welcome = ShowWelcome(container)
        Try
            ' The notices must be longer than 20 characters so that both the first window and the
            ' window shifted by one exist.
            Dim notices As String = welcome.GetLibraryMessage()
            Assert.True(notices.Length > 20)
            Assert.Equal(CStr(Now.Month), welcome.lbl_02.Text)
            Assert.Equal(CStr(Now.Day), welcome.lbl_03.Text)
            ' DayOfWeek is 0 for Sunday, so for example Wednesday is 3 and selects "水".
            Assert.Equal("日月火水木金土".Substring(Now.DayOfWeek, 1), welcome.lbl_07.Text)

            ' 20文字ずつ1文字ずつずれて流れる
            Assert.True(WaitFor(Function() welcome.TextBox1.Text <> ""))
            ' The first non-empty text is characters 0 to 19; after the next change, the window
            ' starts one character later.
            Dim first As String = welcome.TextBox1.Text
            Assert.Equal(notices.Substring(0, 20), first)
            Assert.True(WaitFor(Function() welcome.TextBox1.Text <> first))
            Assert.Equal(notices.Substring(1, 20), welcome.TextBox1.Text)
        Finally
            container.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Next_OpensTheMainMenuInTheContainer()
        Dim container As Form = Nothing
        Dim welcome = ShowWelcome(container)
        Try
            welcome.Button1.PerformClick()
            ' Single checks that exactly one main menu was opened in this container.
            Dim menu = container.MdiChildren.OfType(Of frm_01_Main)().Single()
            Assert.True(menu.Visible)
            ' The menu's tabs must appear in exactly this order with these captions.
            Assert.Equal({"資料", "貸出返却", "傾向分析", "利用者", "運用情報"},
                         menu.TC_Main.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text).ToArray())

            '資料タブの受入は受入画面をコンテナの中に開く
            menu.btn_Ukeire.PerformClick()
            ' The intake form becomes a child of the same container.
            Assert.True(container.MdiChildren.OfType(Of frm_12_Ukeire)().Single().Visible)
        Finally
            container.Dispose()
        End Try
    End Sub

    'コンテナを閉じ、答えを順に返す。表示されたメッセージを返す
    Private Function CloseProgram(ParamArray answers() As DialogResult) As List(Of String)
        ' Each call uses a fresh container; closing it asks for confirmation, and a Yes leads to
        ' the backup question.
        Dim container As Form = Nothing
        ShowWelcome(container)
        Using answerer As New MessageBoxAnswerer(answers)
            ' The boxes are answered in the order given; the wait gives the close and the backup
            ' up to 5 s to finish.
            container.Close()
            WaitFor(Function() container.IsDisposed, 5000)
            Application.DoEvents()
            ' The container is disposed again in case the close was refused or timed out.
            container.Dispose()
            ' Texts is still readable after the Using block ends, because Dispose only stops the
            ' timer.
            Return answerer.Texts
        End Using
    End Function

    <Fact>
    Public Sub Exit_WithBackup_WritesTheDatabasesAndRotatesTheOldFile()
        Dim dir As String = Path.Combine(Application.StartupPath, "Backup")
        ' Backup_SP6.Bak is seeded with "old" and Backup_SP6_2.Bak is removed. Finding "old" in _2
        ' afterwards shows the previous backup was moved aside before the new one was written.
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "Backup_SP6.Bak"), "old")
        File.Delete(Path.Combine(dir, "Backup_SP6_2.Bak"))

        Dim texts = CloseProgram(DialogResult.Yes, DialogResult.Yes)

        Assert.Equal(2, texts.Count)
        Assert.Contains("終了しますか", texts(0))
        Assert.Contains("自動ﾊﾞｯｸｱｯﾌﾟ", texts(1))
        Assert.Equal("old", File.ReadAllText(Path.Combine(dir, "Backup_SP6_2.Bak")))
        Dim backup As String = File.ReadAllText(Path.Combine(dir, "Backup_SP6.Bak"))
        ' Only the first 10 characters of the notices are compared; the backup must also contain
        ' the 未返却図書60sql text.
        Assert.Contains(New Frm_00_Main().GetLibraryMessage().Substring(0, 10), backup)
        Assert.Contains("未返却図書60sql", backup)
    End Sub

    '自動バックアップ＝2（指定のフォルダ）：そのフォルダの古いファイルを回して書く。プログラムの Backup フォルダは触らない
    <Fact>
    Public Sub Exit_WithBackupToTheChosenFolder_RotatesThatFolder()
        Dim chosen As String = Path.Combine(Application.StartupPath, "BackupChosen")
        Dim dir As String = Path.Combine(Application.StartupPath, "Backup")
        If Directory.Exists(chosen) Then Directory.Delete(chosen, True)
        Directory.CreateDirectory(chosen)
        File.WriteAllText(Path.Combine(chosen, "Backup_SP6.Bak"), "old")
        ' The program's Backup folder gets a marker file, and it must be unchanged afterwards, so
        ' only the chosen folder is written.
        File.WriteAllText(Path.Combine(dir, "Backup_SP6.Bak"), "startup")
        ' Setting 2 takes the folder from 自動バックアップ指定; Finally restores setting 1 and the stored
        ' path.
        ExecuteOnSchoolDb("UPDATE Ｔ＿基本情報 SET 自動バックアップ = 2, 自動バックアップ指定 = @p0", chosen)
        Try
            Dim texts = CloseProgram(DialogResult.Yes, DialogResult.Yes)

            Assert.Equal(2, texts.Count)
            Assert.Equal("old", File.ReadAllText(Path.Combine(chosen, "Backup_SP6_2.Bak")))
            Assert.Contains("未返却図書60sql", File.ReadAllText(Path.Combine(chosen, "Backup_SP6.Bak")))
            Assert.Equal("startup", File.ReadAllText(Path.Combine(dir, "Backup_SP6.Bak")))
        Finally
            ExecuteOnSchoolDb("UPDATE Ｔ＿基本情報 SET 自動バックアップ = 1, 自動バックアップ指定 = @p0", "C:\")
        End Try
    End Sub

    <Fact>
    Public Sub Exit_AnsweredNo_AsksOnceAndKeepsTheProgram()
        Dim container As Form = Nothing
        ShowWelcome(container)
        Try
            ' The only answer is No, so a second message would be answered with OK and be counted.
            Using answerer As New MessageBoxAnswerer(DialogResult.No)
                container.Close()
                ' The test waits for the first message, then pumps once more so that any second
                ' one could appear before the count is checked.
                WaitFor(Function() answerer.Texts.Count > 0, 5000)
                Application.DoEvents()
                Assert.Single(answerer.Texts)
                ' No cancels the close, so the container is still alive.
                Assert.False(container.IsDisposed)
            End Using
        Finally
            container.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Exit_WithBackupToAMissingFolder_ShowsTheFailure()
        Dim dir As String = Path.Combine(Application.StartupPath, "Backup")
        ' Without the Backup folder, writing fails, and the last message must report it. Finally
        ' recreates the folder.
        If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Try
            Dim texts = CloseProgram(DialogResult.Yes, DialogResult.Yes)
            Assert.Contains("ﾊﾞｯｸｱｯﾌﾟに失敗しました", texts.Last())
            Assert.False(File.Exists(Path.Combine(dir, "Backup_SP6.Bak")))
        Finally
            Directory.CreateDirectory(dir)
        End Try
    End Sub

End Class
