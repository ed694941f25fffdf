' Serves as the main menu form. On load it shows a background picture and today's month, day and
' weekday, reads a message from the database, and scrolls the message through a 20-character text
' box on a 500 ms timer. Each label click, and the button click, opens a new frm_01_Main beside
' this form in the same parent, on a chosen tab. Closing asks for confirmation and can run an
' automatic backup: GetBackupDir reads the backup mode and folder into Back_s, the handler rotates
' the Backup_SP6 files, and DB_BKUP has SQL Server write two databases into Backup_SP6.Bak.
Imports System.Data.SqlClient
Imports System.IO

Public Class Frm_00_Main

#Region "変数宣言"
    Dim Connection As String                            '//<--追加
    ''' <summary>
    ''' Holds the backup folder from the 自動バックアップ指定 column, with all spaces removed. Only
    ''' GetBackupDir writes it, and only when the mode is 2. The closing handler and DB_BKUP both
    ''' read it after calling GetBackupDir.
    ''' </summary>
    Dim Back_s As String    '//<--追加
    Dim blnExit As Boolean  '終了の確認に答えた後はTrue
#End Region

    Private Sub Frm_00_Main_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Runs on every activation, so the form goes back to maximized whenever it regains focus,
        ' even if the user restored it.
        Me.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strPic As String

        strPic = Application.StartupPath + "\images\水の中1216PC.jpg"
        ' The form is first sized to the screen's working area and then maximized below.
        ' StretchImage scales the picture to the picture box's size, not to the image's own size.
        Width = Screen.GetWorkingArea(Me).Width
        Height = Screen.GetWorkingArea(Me).Height
        'サイズ
        PictureBox1.BackgroundImage = Nothing
        PictureBox1.Size = New Size(1024, 768)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        PictureBox1.ImageLocation = strPic
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

        ' Month and day are shown as plain numbers without padding, so March 5 shows 3 and 5.
        lbl_02.Text = Now.Month
        lbl_03.Text = Now.Day
        ' Uses only the first character of the localized weekday name as the weekday label.
        lbl_07.Text = Mid(WeekdayName(Weekday(Now, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.System), 1, 1)

        'フォームの配置
        Dim posX As Integer
        Dim posY As Integer

        posX = Me.Left
        posY = Me.Top
        Me.Location = New Point(posX, posY)

        Dim sz As Size
        sz = Me.ClientSize

        ' Each 500 ms tick moves the scroll window one character. A 25-character message therefore
        ' takes 26 ticks, about 13 seconds, per pass.
        Timer1.Interval = 500
        Timer1.Enabled = True

        ' The message is read once at load, so later changes in the table appear only when the
        ' form is loaded again.
        someTextIWantToScroll = GetLibraryMessage()

		' A message of exactly 20 characters or fewer, including an empty one, is not scrolled.
		' The condition below needs it to be strictly longer than the window.
		scrollingTextSelector = someTextIWantToScroll

		'出力文字数より短い場合にはスクロール表示しない
		If (numberOfCharactersToDisplay < scrollingTextSelector.Length) Then
			'文字数が足りない場合足して1ループ分のスペースを作る(テキストボックスにゴミを残すため)
			While Not (scrollingTextSelector.Length > someTextIWantToScroll.Length + numberOfCharactersToDisplay)
				' Worked example with a 25-character message: 25 is not more than 25 + 20 = 45, so
				' one space and a copy are added, giving 51. Since 51 > 45, the loop stops, and
				' every window the timer takes (start 0 to 25, length 20) lies inside the buffer.
				scrollingTextSelector += " " + someTextIWantToScroll
			End While

			'タイマー停止フラグOFF
			Timer_F = 1
		Else
			'タイマー停止フラグON
			Timer_F = 0
		End If

	End Sub

    Private Sub Lbl_11_Click(sender As Object, e As EventArgs) Handles Lbl_11.Click

        Cursor = Cursors.WaitCursor

        ' Each click creates a new frm_01_Main, so repeated clicks open several separate windows.
        ' Setting MdiParent to this form's ParentForm puts the new form in the same container as
        ' this one.
        Dim NForm As New frm_01_Main

        '-- フォームの表示
        NForm.MdiParent = Me.ParentForm
        ' The tab is selected before Show, so the form opens already on that page. The other label
        ' handlers differ only in using TabPage2 to TabPage5.
        NForm.TC_Main.SelectedTab = NForm.TabPage1
        NForm.Show()
		Cursor = Cursors.Arrow


    End Sub

    Private Sub Lbl_12_Click(sender As Object, e As EventArgs) Handles Lbl_12.Click

		Cursor = Cursors.WaitCursor

		Dim NForm As New frm_01_Main

        '-- フォームの表示
        NForm.MdiParent = Me.ParentForm
        NForm.TC_Main.SelectedTab = NForm.TabPage2
        NForm.Show()
		Cursor = Cursors.Arrow

	End Sub

    Private Sub Lbl_13_Click(sender As Object, e As EventArgs) Handles Lbl_13.Click

		Cursor = Cursors.WaitCursor

		Dim NForm As New frm_01_Main

        '-- フォームの表示
        NForm.MdiParent = Me.ParentForm
        NForm.TC_Main.SelectedTab = NForm.TabPage3
        NForm.Show()
		Cursor = Cursors.Arrow

	End Sub

    Private Sub Lbl_14_Click(sender As Object, e As EventArgs) Handles Lbl_14.Click

		Cursor = Cursors.WaitCursor

		Dim NForm As New frm_01_Main

        '-- フォームの表示
        NForm.MdiParent = Me.ParentForm
        NForm.TC_Main.SelectedTab = NForm.TabPage4
        NForm.Show()
		Cursor = Cursors.Arrow

	End Sub

    Private Sub Lbl_15_Click(sender As Object, e As EventArgs) Handles Lbl_15.Click

		Cursor = Cursors.WaitCursor

		Dim NForm As New frm_01_Main

        '-- フォームの表示
        NForm.MdiParent = Me.ParentForm
        NForm.TC_Main.SelectedTab = NForm.TabPage5
        NForm.Show()
		Cursor = Cursors.Arrow

	End Sub

    Private Sub frm_00_Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        '-------------------------------------------------------------------------------
        ' 機能      : フォームCloseイベント
        '
        ' 返り値    : なし
        '
        '　機能説明　
        '
        ' 備考      :
        '-------------------------------------------------------------------------------
        Dim cs As New cUnLHA
        ' Holds GetBackupDir's code: 0 for the root of C:, 1 for Backup under the startup path, 2
        ' for the folder in Back_s, and -1 when the setting could not be read.
        Dim rtn As Long

        ' Mono の Application.Exit は同じフォームの Closing をもう一度呼ぶので、答えた後は問い直さない
        If blnExit Then Exit Sub
        Try
            If MessageBox.Show( _
               "「School PRO」を終了しますか？", _
               "「School PRO」終了確認", _
               MessageBoxButtons.YesNo, _
               MessageBoxIcon.Question, _
               MessageBoxDefaultButton.Button1) = _
                Windows.Forms.DialogResult.Yes Then
                ' Set as soon as the user agrees, before the backup question, so the Closing
                ' raised again by Application.Exit passes straight through.
                blnExit = True
                '４．自動バックアップチェック
                If MessageBox.Show("「School PRO」を自動ﾊﾞｯｸｱｯﾌﾟを行い終了しますか？", _
                                   "「School PRO」自動ﾊﾞｯｸｱｯﾌﾟ確認", _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question, _
                                   MessageBoxDefaultButton.Button1) = _
                    Windows.Forms.DialogResult.Yes Then

                    ' ﾊﾞｯｸｱｯﾌﾟファイル回転
                    rtn = GetBackupDir()
                    ' 2 rotates the files in the chosen folder (Back_s). Any other result but 0,
                    ' including -1 on a read error, rotates the Backup folder under the startup path.
                    Dim strBkDir As String = If(rtn = 2, Back_s, Application.StartupPath + "\Backup")
                    ' Rotation runs oldest first: delete _5, move _4 to _5, _3 to _4, _2 to _3,
                    ' and the current file to _2. Each Move target has just been freed, and
                    ' File.Move throws when the target already exists.
                    If rtn = 0 Then
                        '常に起動ドライブ直下
                        'C:\Backup_SP6_5.bakを削除(存在しない場合処理なし)
                        System.IO.File.Delete("C:\Backup_SP6_5.Bak")
                        ' Dir returns an empty string when no file matches, so each step acts only
                        ' on files that exist.
                        If Dir("C:\Backup_SP6_5.Bak") > "" Then
                            System.IO.File.Delete("C:\Backup_SP6_5.Bak")
                        End If
                        If Dir("C:\Backup_SP6_4.Bak") > "" Then
                            System.IO.File.Move("C:\Backup_SP6_4.Bak", "C:\Backup_SP6_5.Bak")
                        End If
                        If Dir("C:\Backup_SP6_3.Bak") > "" Then
                            System.IO.File.Move("C:\Backup_SP6_3.Bak", "C:\Backup_SP6_4.Bak")
                        End If
                        If Dir("C:\Backup_SP6_2.Bak") > "" Then
                            System.IO.File.Move("C:\Backup_SP6_2.Bak", "C:\Backup_SP6_3.Bak")
                        End If
                        If Dir("C:\Backup_SP6.Bak") > "" Then
                            System.IO.File.Move("C:\Backup_SP6.Bak", "C:\Backup_SP6_2.Bak")
                        End If
                    Else
                        'Backup_SP6_5.bakを削除(存在しない場合処理なし)
                        System.IO.File.Delete(strBkDir + "\Backup_SP6_5.Bak")
                        If Dir(strBkDir + "\Backup_SP6_5.Bak") > "" Then
                            System.IO.File.Delete(strBkDir + "\Backup_SP6_5.Bak")
                        End If
                        If Dir(strBkDir + "\Backup_SP6_4.Bak") > "" Then
                            System.IO.File.Move(strBkDir + "\Backup_SP6_4.Bak", _
                                                strBkDir + "\Backup_SP6_5.Bak")
                        End If
                        If Dir(strBkDir + "\Backup_SP6_3.Bak") > "" Then
                            System.IO.File.Move(strBkDir + "\Backup_SP6_3.Bak", _
                                                strBkDir + "\Backup_SP6_4.Bak")
                        End If
                        If Dir(strBkDir + "\Backup_SP6_2.Bak") > "" Then
                            System.IO.File.Move(strBkDir + "\Backup_SP6_2.Bak", _
                                                strBkDir + "\Backup_SP6_3.Bak")
                        End If
                        If Dir(strBkDir + "\Backup_SP6.Bak") > "" Then
                            System.IO.File.Move(strBkDir + "\Backup_SP6.Bak", _
                                                strBkDir + "\Backup_SP6_2.Bak")
                        End If
                    End If

                    'Backup_SP6.bakに書き込み
                    If DB_BKUP(MC.Str.GetDBname, "Backup_SP6.Bak", "INIT") = False Then
                        '失敗
                        MessageBox.Show("ﾊﾞｯｸｱｯﾌﾟに失敗しました。" & vbCrLf & vbCrLf & _
                                        "処理を中止します。 " & vbCrLf & vbCrLf, _
                                        "ﾊﾞｯｸｱｯﾌﾟ", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxDefaultButton.Button2)
                        ' Returns before the second backup and without calling Application.Exit.
                        ' e.Cancel is left as it came in.
                        Exit Sub
                    End If

                    '未返却図書を見つける用sql文ファイルに書き込み
                    If DB_BKUP("未返却図書60sql", "Backup_SP6.Bak", "NOINIT") = False Then
                        '失敗
                        MessageBox.Show("ﾊﾞｯｸｱｯﾌﾟに失敗しました。" & vbCrLf & vbCrLf & _
                                        "処理を中止します。 " & vbCrLf & vbCrLf, _
                                        "ﾊﾞｯｸｱｯﾌﾟ", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxDefaultButton.Button2)
                        ' Reached when appending 未返却図書60sql fails. The first call used INIT, so
                        ' Backup_SP6.Bak still holds the main database's fresh backup set. The
                        ' second call uses NOINIT so it adds its set after that one.
                        Exit Sub
                    End If

                    '終了
                    Application.Exit()
                    '
                Else
                    '終了
                    Application.Exit()
                End If
                '
                e.Cancel = True
            End If

            ' Every path that reaches this line cancels this close. The program ends only through
            ' Application.Exit, whose repeated Closing is let through by the blnExit check.
            e.Cancel = True
            '
        Catch uaex As System.UnauthorizedAccessException
            '
            MessageBox.Show( _
                "バックアップに失敗しました。" & vbCrLf & vbCrLf & _
                "指定したバックアップ先は書き込み権限がありません。 " & vbCrLf & vbCrLf & _
                "バックアップ先の書き込み権限を変更するかバックアップ先を変更してください。 " & vbCrLf & vbCrLf, _
                "ﾊﾞｯｸｱｯﾌﾟ", _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation)
            ' Raised, for example, by File.Delete or File.Move when the backup folder is not
            ' writable. blnExit is already True here, so the next close attempt passes straight
            ' through without asking again.
            Me.Cursor = Cursors.Arrow

        Catch ex As Exception
            '
            MessageBox.Show(ex.ToString)
            Me.Cursor = Cursors.Arrow

        End Try
    End Sub

    ''' <summary>
    ''' Reads the first row of Ｔ＿基本情報 and maps 自動バックアップ to a return code. Stored values 0, 1 and 2
    ''' are returned as they are. A missing row or any other value gives 0, and a failed connection
    ''' or query gives -1 after showing the error. Mode 2 also stores the folder in Back_s.
    ''' </summary>
    Private Function GetBackupDir() As Long
        '-------------------------------------------------------------------------------
        ' 機能      : 自動バックアップ情報を取得する
        '
        ' 返り値    : なし
        '
        '　機能説明　
        '
        ' 備考      :
        '-------------------------------------------------------------------------------
        Dim rtn As Long
        Dim sSQL As String
        Dim cn As New SqlConnection
        Dim cm As New SqlCommand
        Dim dr As SqlDataReader
        Dim sCOL As String = ""

        Try
            With cn
                .ConnectionString = MC.Str.GetServerConnection
                .Open()
                Try
                    sSQL = "SELECT 自動バックアップ,自動バックアップ指定 "
                    sSQL = sSQL & "FROM Ｔ＿基本情報 "
                    '
                    With cm
                        .Connection = cn
                        .CommandType = CommandType.Text

                        .CommandText = sSQL
                        dr = .ExecuteReader
                    End With

                    ' Only the first row is used; any other rows are ignored.
                    If dr.Read Then
                        Select Case dr("自動バックアップ")
                            Case 0
                                rtn = 0
                            Case 1
                                rtn = 1
                            Case 2
                                ' Spaces are removed anywhere in the stored path, so "D:\ My
                                ' Backup" becomes "D:\MyBackup".
                                Back_s = CStr(dr("自動バックアップ指定")).Replace(" ", "")              '//<--追加
                                rtn = 2
                        End Select
                    Else
                        rtn = 0
                        'ﾚｺｰﾄﾞがなければNG
                    End If

                Catch ex As Exception
                    MessageBox.Show(ex.Message & "mdl_Common:GetCD_FLG")
                    If .State <> ConnectionState.Closed Then
                        .Close()
                    End If
                    .Dispose()
                    rtn = -1
                Finally
                    If .State <> ConnectionState.Closed Then
                        .Close()
                    End If
                    .Dispose()
                End Try
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message & "mdl_Common:GetCD_FLG")
            If cn.State <> ConnectionState.Closed Then
                cn.Close()
            End If
            cn.Dispose()
            rtn = -1
        Finally
            If cn.State <> ConnectionState.Closed Then
                cn.Close()
            End If
            cn.Dispose()
        End Try

        GetBackupDir = rtn
    End Function

    ''' <summary>
    ''' Backs up strDbName into strCreTNam in the folder that GetBackupDir picks. Returns False
    ''' after showing the error. When the settings cannot be read it writes nothing and returns True.
    ''' </summary>
    Private Function DB_BKUP(ByVal strDbName As String, ByVal strCreTNam As String, ByVal strINIT As String) As Boolean
        '-------------------------------------------------------------------------------
        ' 機能      : データベースのバックアップ
        '
        ' 返り値    : 成功時True
        '
        '　機能説明　
        '
        ' 備考      :
        '-------------------------------------------------------------------------------
        Dim cn As New SqlConnection
        Dim cm As New SqlCommand
        Dim strSQL As String
        Dim strBkupPath As String
        Dim dtmToDay As DateTime = DateTime.Now

        strBkupPath = ""

        ' The mode is read again on every call here, not taken from the closing handler's earlier
        ' read.
        Select Case GetBackupDir()    '//<--変更
            Case 0
                ' For mode 0 only the drive is used. The "\" added when building TO DISK gives C:\
                ' plus the file name, the same files the rotation moves.
                strBkupPath = "C:"
            Case 1
                strBkupPath = Application.StartupPath + "\Backup"
            Case 2
                Try
                    strBkupPath = Back_s                                   '//<--追加
                Catch ex As Exception
                    MessageBox.Show("指定されたバックアップ先がみつかりません。" & System.Environment.NewLine & _
                                        "自動バックアップを行わずに終了します。", _
                                        "バックアップエラー", _
                                         MessageBoxButtons.OK)
                End Try
            Case Else
                ' The settings could not be read: nothing is written and, as the message says, the
                ' exit goes on without a backup.
                MessageBox.Show("指定されたバックアップ先がみつかりません。" & System.Environment.NewLine & _
                                    "自動バックアップを行わずに終了します。", _
                                    "バックアップエラー", _
                                     MessageBoxButtons.OK)
                Return True
        End Select

        strCreTNam = strCreTNam

        '
        Try
            With cn
                .ConnectionString = MC.Str.GetServerConnection
                .Open()
                Try

                    strSQL = ""

                    '書き込みDBを指定
                    strSQL = strSQL & "USE [" & Replace(strDbName, "]", "]]") & "];"

                    strSQL = strSQL & "BACKUP DATABASE [" & Replace(strDbName, "]", "]]") & "] "
                    ' Doubling single quotes keeps the path inside the N'...' literal. The SQL
                    ' Server service opens this path, not this process, so the path must be valid
                    ' on the server machine.
                    strSQL = strSQL & "TO  DISK = N'" & Replace(strBkupPath, "'", "''") & "\" & Replace(strCreTNam, "'", "''") & "' "
                    '
                    If strINIT = "INIT" Then
                        ' INIT overwrites the backup sets already in the file, while NOINIT
                        ' appends a new set after them. Any strINIT other than "INIT" gets NOINIT.
                        strSQL = strSQL & "WITH NOFORMAT, INIT,  "
                    Else
                        If strINIT = "NOINIT" Then
                            strSQL = strSQL & "WITH NOFORMAT, NOINIT,  "
                        Else
                            strSQL = strSQL & "WITH NOFORMAT, NOINIT,  "
                        End If
                    End If
                    ' The backup set name is the current local date and time, in the current
                    ' culture's default format, followed by ﾊﾞｯｸｱｯﾌﾟ.
                    strSQL = strSQL & "Name = N'" & dtmToDay.ToString & " ﾊﾞｯｸｱｯﾌﾟ', "
                    strSQL = strSQL & "SKIP, NOREWIND, NOUNLOAD,  "
                    strSQL = strSQL & "STATS = 10;"

                    '
                    With cm
                        .Connection = cn
                        .CommandType = CommandType.Text
                        .CommandText = strSQL
                        ' A backup can outlast the default 30-second command timeout, so it is
                        ' allowed up to 180 seconds.
                        .CommandTimeout = 180
                        .ExecuteNonQuery()
                    End With

                    ' Returning inside the Try still runs both Finally blocks, which close and
                    ' dispose the connection.
                    Return True

                    '
                Catch ex As Exception
                    MessageBox.Show(ex.Message & "mdl_Common:GetCD_FLG")
                    If .State <> ConnectionState.Closed Then
                        .Close()
                    End If
                    .Dispose()
                    Return False
                Finally
                    If .State <> ConnectionState.Closed Then
                        .Close()
                    End If
                    .Dispose()
                End Try
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message & "mdl_Common:GetCD_FLG")
            If cn.State <> ConnectionState.Closed Then
                cn.Close()
            End If
            cn.Dispose()
            Return False
        Finally
            If cn.State <> ConnectionState.Closed Then
                cn.Close()
            End If
            cn.Dispose()
        End Try


    End Function

	Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click

		Cursor = Cursors.WaitCursor

		Dim NForm As New frm_01_Main

		'-- フォームの表示
		NForm.MdiParent = Me.ParentForm
		NForm.Show()
		Cursor = Cursors.Arrow

	End Sub

	Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

		'表示開始位置
		Static StartIndex As Integer = 0

		'出力文字数より短い場合にはスクロールさせない
		If Timer_F = 1 Then
			'表示文字列を出力
			TextBox1.Text = scrollingTextSelector.Substring(StartIndex, numberOfCharactersToDisplay)
			TextBox1.Text = scrollingTextSelector.Substring(StartIndex, numberOfCharactersToDisplay)

			'位置を右へ移す
			StartIndex = StartIndex + 1

			'出力文字列を超えたら先頭に戻す
			If StartIndex > someTextIWantToScroll.Length Then
				' With a 25-character message, StartIndex runs from 0 to 25. The window at 25
				' starts at the space before the copy, and the window at 26 would equal the one at
				' 0, so wrapping after 25 keeps the scroll continuous.
				StartIndex = 0
			End If

		Else
			'出力文字数より短い場合には文字列をそのまま表示
			TextBox1.Text = scrollingTextSelector

		End If

	End Sub

	''' <summary>
	''' Joins every メッセージ with ID 2, in 生徒番号 order, with no separator between them. Returns "" when
	''' there are no rows or when any error occurs, without showing the error.
	''' </summary>
	Public Function GetLibraryMessage() As String


		Dim MSG As String = ""
		Dim cn As New SqlConnection
		Dim cm As New SqlCommand
		Dim dr As SqlDataReader = Nothing

		'SQLステートメント生成
		Dim Sql As String = "SELECT メッセージ "
		Sql += "FROM Ｔ＿メッセージ "
		Sql += "WHERE ID=2 "
		Sql += "ORDER BY 生徒番号 ASC "

		Try

			'コマンドオブジェクトの生成
            cn.ConnectionString = MC.Str.GetServerConnection()
            cm.Connection = cn


			cm.CommandText = Sql
			cn.Open()

			dr = cm.ExecuteReader

			If dr.HasRows = False Then
				Return ""
			End If

			Do While dr.Read()

				If (MSG.Trim().Length > 0) Then
					MSG = MSG + ""
				End If

				' CStr on a DBNull value throws, which lands in the Catch and turns the whole
				' result into "".
				MSG += CStr(dr("メッセージ"))

			Loop
		Catch ex As Exception

			Return ""

		Finally
			' Finally also runs on the early Return paths, so the reader and connection are closed
			' however the function leaves.
			If dr IsNot Nothing Then
				dr.Close()
			End If

			If cn IsNot Nothing Then
				cn.Close()
			End If

		End Try

		Return MSG

	End Function

#Region "変数"

	''' <summary>
	''' Raw message from GetLibraryMessage. Its length decides when the scroll position wraps back
	''' to 0.
	''' </summary>
	Private someTextIWantToScroll As String = ""
	''' <summary>
	''' Width of the scroll window in characters. Load sizes the buffer from it, and Timer1_Tick
	''' cuts each window with it.
	''' </summary>
	Private numberOfCharactersToDisplay As Integer = 20
	''' <summary>
	''' The message repeated with spaces until it is longer than one message plus one window. It
	''' stays Nothing until Load runs.
	''' </summary>
	Private scrollingTextSelector As String

	''' <summary>
	''' Set to 1 while the message scrolls, and 0 when it fits in the window and is shown as it is.
	''' </summary>
	Private Timer_F As Integer = 0

#End Region



End Class
