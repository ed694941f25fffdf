#Region "Imports"

Imports VBReport7
Imports VBReport7.Report
Imports VBReport7.Preview
Imports VBReport7.Formatter
Imports VBReport7.FileType
Imports VBReport7.Components
Imports ExtensionMethods

#End Region

Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

#Region "変数定義"
#End Region

#Region "メニュー／ツールバー"
    ''' <summary>
    ''' Imports a download file chosen by the user into the TRCD table of BOOKDATA\TrcDB.mdb, one
    ''' table row per record. The file is first copied to BOOKDATA\Temp.mrc, and its first two
    ''' characters pick the line layout. The field mapping in Ｔ＿ＴＲＣＤ取込ﾕｰﾃｨﾘﾃｨ is then loaded into
    ''' TRCD_DAT, and the TRCD table is emptied. Each header line (HD, HT or ##) inserts a row whose
    ''' ID is the running lngPointer; each later tagged line is matched to a TRCD_DAT entry,
    ''' reshaped by field name and field type, and written to that row by UPDATE. A second or later
    ''' 990A00 line in a run passes the newest row's values to Isert_Douitubon instead, and
    ''' fixed-column values saved from 登録番号 lines are written to the row with ID lngPointer - 1.
    ''' </summary>
    Private Sub TRC_INSERT()
        'DefDate: 2005/01/04       
        'ThisSub: Ｔ＿TRCD取込ソフトウェア
        'Context: tblTRCD,Ｔ＿TRCD取込ﾕｰﾃｨﾘﾃｨ→TrcDB.mdb
        '
        Dim objOpenFile As New OpenFileDialog
        Dim strfilename As String
        Dim strFileBack As String
        Dim strSQL As String = ""
        ' File number from FreeFile; it is reused for both the format check and the main reading
        ' pass.
        Dim ReadID As Long
        Dim strLine As String
        Dim StrCheck As String
        Dim lngPointer As Long
        ' Starts at 0 as a Long. It first counts the mapping rows stored into TRCD_DAT and is
        ' later reused as the index in the tag search.
        Dim lngCount As Long
        ' 0 for HD, 1 for HT, 2 for ##; only the value 2 changes anything, namely the column where
        ' a line's value starts.
        Dim ST_Moji_Code As Integer
        ' Counts consecutive 990A00 lines. It returns to 0 on any other tag or on a non-numeric
        ' 990A00 line.
        Dim intCount_ank As Integer
        ' Goes between the old and new text when varValue_sav already holds something. Here it is
        ' only ever set to "".
        Dim 分類記号マーク As String = ""
        Dim ix As Long
        ' Last MAX(ID) read from Trcd; if MAX(ID) comes back null, it keeps its earlier value (0
        ' at first).
        Dim intMaxID As Integer
        ' The six-character tag that matched; the 出版社 and 件名 branches choose their output from it.
        Dim markTag As String

        Dim strTag As String
        ' 1-based position in TRCD_Tag of the six-character slice being compared, stepping by 7.
        Dim lngParaCount As Long
        ' varValue is this line's value after name- and type-specific reshaping; varValue_sav is
        ' what is actually written.
        Dim varValue As Object
        Dim varValue_sav As Object
        Dim tmpStr As String

        ' Filled only in the 登録番号 branch from fixed columns, written to ID lngPointer - 1 by the
        ' six blocks after the main UPDATE, and set back to "" after every matched line.
        Dim 別置記号Sav As Object = ""
        Dim 分類記号Sav As Object = ""
        Dim 図書記号sav As Object = ""
        Dim 巻冊記号sav As Object = ""
        Dim 受入日sav As Object = ""
        Dim 価格sav As Object = ""
        Dim 登録番号sav As Object = ""

        ' Accumulators for fields that can span several lines of one record; each new tag line is
        ' appended, and each header line clears them all.
        Dim 書名マーク As String
        Dim 書名ふりがなマーク As String
        Dim 叢書名等マーク As String
        Dim 叢書名等かなマーク As String
        Dim 著者名マーク As String
        Dim 著者名ふりがなマーク As String
        Dim 件名マーク As String
        ' Number taken from columns 10-18 of the latest numeric 990A00 line; it is passed to
        ' Isert_Douitubon as a string.
        Dim int連番 As Integer

        objOpenFile.Title = "TRCDダウンロードデータを指定してください。"
        objOpenFile.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)

        ' Cancelling leaves the file system and the database untouched.
        If objOpenFile.ShowDialog() <> DialogResult.OK Then Exit Sub

        Try
            If Len(objOpenFile.FileName) > 0 Then

                ' Dir returns the bare file name only if the file exists, otherwise an empty
                ' string, which makes the later length check skip the whole import.
                strfilename = Dir(objOpenFile.FileName)

                Me.Refresh()

                StatusBar1.Text = "[ " & objOpenFile.FileName & " ] を読み込みを準備中..."
                StatusBar1.Refresh()

                ' The import reads a copy, so the chosen file is only opened for the Copy.
                ' File.Delete does not fail when Temp.mrc is absent, but the BOOKDATA folder must
                ' exist.
                strFileBack = System.Windows.Forms.Application.StartupPath & "\" & "BOOKDATA" & "\Temp.mrc"
                System.IO.File.Delete(strFileBack)
                System.IO.File.Copy(objOpenFile.FileName, strFileBack, True)

                Me.Cursor = Cursors.WaitCursor

                ReadID = FreeFile()
                FileOpen(ReadID, strFileBack, OpenMode.Input, , )

                ' Only the first line is read here, to tell the format apart.
                strLine = LineInput(ReadID)

                ' A copy beginning "HT..." gives ST_Moji_Code 1, and one beginning "##..." gives
                ' 2.
                Select Case Mid(strLine, 1, 2)
                    Case "HD"
                        ST_Moji_Code = 0
                    Case "HT"
                        ST_Moji_Code = 1
                    Case "##"
                        ST_Moji_Code = 2
                    Case Else
                        ' TRCD has not been cleared at this point, so rejecting the file keeps the
                        ' previous import's rows.
                        MsgBox("ＴＲＣＤのファイル形式ではありません。", MsgBoxStyle.Critical, "TRCD取り込みエラー")
                        FileClose(ReadID)
                        Me.Cursor = Cursors.Arrow
                        Exit Sub
                End Select
                ' Closed so that the main pass reopens at the top, where this same header line
                ' creates the first row.
                FileClose(ReadID)

                If Len(strfilename) > 0 Then

                    Dim cn As New OleDb.OleDbConnection
                    Dim MyCommand As New OleDb.OleDbCommand
                    Dim myReader As OleDb.OleDbDataReader

                    Dim strSelectSQL As String = "SELECT * FROM Ｔ＿ＴＲＣＤ取込ﾕｰﾃｨﾘﾃｨ"

                    Try
                        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                        MyCommand.Connection = cn
                        MyCommand.CommandText = strSelectSQL

                        cn.Open()
                        myReader = MyCommand.ExecuteReader()
                        ' With no mapping rows, the loop is skipped and TRCD_DAT keeps whatever it
                        ' held before; the tag search still reads entries 0 through 20.
                        If myReader.HasRows = False Then
                            GoTo myReaderClose
                        End If

                        While myReader.Read
                            ' Rows go in from index lngCount. Each TRCD_Tag is later searched as
                            ' six-character tags starting at characters 1, 8, 15 and so on.
                            With TRCD_DAT(lngCount)
                                .TRCD_Name = myReader.Item("台帳フィールド名")
                                .TRCD_No = myReader.Item("台帳フィールドNo")
                                .TRCD_Type = myReader.Item("台帳フィールドタイプ")
                                .TRCD_Tag = myReader.Item("タグ")
                                .TRCD_Item = myReader.Item("全角半角フラグ")
                            End With
                            lngCount += 1
                        End While
myReaderClose:
                    Catch ex As Exception
                        If Not cn Is Nothing Then cn.Close()
                        ' The rethrow reaches the outer Catch, which closes the file and shows the
                        ' abnormal-end message, so nothing is cleared or imported.
                        Throw
                    Finally
                        ' cn must be closed here because the next block assigns a new
                        ' ConnectionString, and an open OleDbConnection refuses that; every later
                        ' block closes it in Finally for the same reason.
                        If Not cn Is Nothing Then cn.Close()
                    End Try

                    '**********************************
                    '   ＴＲＣＤテーブル クリア
                    '**********************************
                    Try
                        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                        ' Every earlier import row is removed, so IDs restart at 1 from
                        ' lngPointer.
                        strSQL = "DELETE * FROM TRCD"

                        MyCommand.Connection = cn
                        MyCommand.CommandText = strSQL

                        cn.Open()
                        myReader = MyCommand.ExecuteReader()
                    Catch ex As Exception
                        If Not cn Is Nothing Then cn.Close()
                        Throw
                    Finally
                        If Not cn Is Nothing Then cn.Close()
                    End Try

                    書名マーク = ""
                    書名ふりがなマーク = ""
                    叢書名等マーク = ""
                    叢書名等かなマーク = ""
                    著者名マーク = ""
                    著者名ふりがなマーク = ""
                    件名マーク = ""
                    int連番 = 0

                    FileOpen(ReadID, strFileBack, OpenMode.Input, , )
                    StatusBar1.Text = "[ " & strFileBack & " ] を読み込み中..."
                    StatusBar1.Refresh()
                    ' The first header line raises this to 1, giving that record ID 1.
                    lngPointer = 0
                    Do Until EOF(ReadID)
                        strLine = ""
                        strTag = ""
                        strLine = LineInput(ReadID)
                        ' Leading blanks are trimmed, so every fixed column position below counts
                        ' from the first non-blank character.
                        strLine = Trim(strLine)
                        If ST_Moji_Code = 2 Then
                            ' Every format takes the tag from the same six characters;
                            ' ST_Moji_Code only decides where the value starts.
                            StrCheck = Strings.Left(strLine, 6)
                        Else
                            StrCheck = Strings.Left(strLine, 6)
                        End If
                        If StrCheck <> "" Then
                        Else
                            ' Blank lines change no counter, so 990A00 lines separated only by
                            ' blank lines still count as consecutive.
                            Continue Do
                        End If
                        If Mid(strLine, 1, 2) <> "HD" And Mid(strLine, 1, 2) <> "HT" And Mid(strLine, 1, 2) <> "##" Then
                            ' Three 990A00 lines in a row give counts 1, 2 and 3. The first goes
                            ' through the normal tag path, and the second and third take the
                            ' Isert_Douitubon branch; a non-numeric number field resets the count
                            ' to 0 and keeps the old int連番.
                            If StrCheck = "990A00" Then
                                intCount_ank = intCount_ank + 1
                                If IsNumeric(Trim(Mid(strLine, 10, 9))) = True Then
                                    int連番 = CInt(Trim(Mid(strLine, 10, 9)))
                                Else
                                    intCount_ank = 0
                                End If
                            Else
                                intCount_ank = 0
                            End If

                            ' Reached only for the second and later 990A00 line of a run. That
                            ' line itself is never matched against TRCD_DAT.
                            If intCount_ank > 1 Then
                                strSelectSQL = "SELECT MAX(Trcd.ID) AS IDの最大 FROM Trcd "

                                Try
                                    MyCommand.Parameters.Clear()
                                    cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\Bookdata\TrcDB.mdb"
                                    MyCommand.Connection = cn
                                    MyCommand.CommandText = strSelectSQL
                                    cn.Open()
                                    myReader = MyCommand.ExecuteReader()

                                    ' If MAX(ID) is null, both intMaxID and lngPointer keep their
                                    ' previous values.
                                    If myReader.HasRows = True Then
                                        myReader.Read()
                                        If myReader.Item("IDの最大") Is System.DBNull.Value Then
                                        Else
                                            intMaxID = myReader.Item("IDの最大")
                                            lngPointer = intMaxID
                                        End If
                                    Else
                                    End If
                                Catch ex As Exception
                                    If Not cn Is Nothing Then cn.Close()
                                    ' Errors here are shown, and the import goes on with the next
                                    ' line.
                                    MessageBox.Show(ex.ToString)
                                Finally
                                    If Not cn Is Nothing Then cn.Close()
                                End Try

                                ' Every column is passed through IIf(IsNull(...),'',...), so
                                ' Isert_Douitubon receives empty text rather than DBNull for
                                ' missing values.
                                strSelectSQL = "SELECT IIf(IsNull([書名]),'',[書名]) AS 書名1, "
                                strSelectSQL &= "IIf(IsNull([書名ふりがな]),'',[書名ふりがな]) AS 書名ふりがな1, "
                                strSelectSQL &= "IIf(IsNull([著者名]),'',[著者名]) AS 著者名1, "
                                strSelectSQL &= "IIf(IsNull([著者名ふりがな]),'',[著者名ふりがな]) AS 著者名ふりがな1, "
                                strSelectSQL &= "IIf(IsNull([出版社]),'',[出版社]) AS 出版社1, "
                                strSelectSQL &= "IIf(IsNull([ISBN]),'',[ISBN]) AS ISBN1, "
                                strSelectSQL &= "IIf(IsNull([出版年]),'',[出版年]) AS 出版年1, "
                                strSelectSQL &= "IIf(IsNull([価格]),'',[価格]) AS 価格1, "
                                strSelectSQL &= "IIf(IsNull([頁数]),'',[頁数]) AS 頁数1, "
                                strSelectSQL &= "IIf(IsNull([叢書名等]),'',[叢書名等]) AS 叢書名等1, "
                                strSelectSQL &= "IIf(IsNull([叢書名等かな]),'',[叢書名等かな]) AS 叢書名等かな1, "
                                strSelectSQL &= "IIf(IsNull([分類記号]),'',[分類記号]) AS 分類記号1, "
                                strSelectSQL &= "IIf(IsNull([別置記号]),'',[別置記号]) AS 別置記号1, "
                                strSelectSQL &= "IIf(IsNull([図書記号]),'',[図書記号]) AS 図書記号1, "
                                strSelectSQL &= "IIf(IsNull([内容紹介]),'',[内容紹介]) AS 内容紹介1, "
                                strSelectSQL &= "IIf(IsNull([件名]),'',[件名]) AS 件名1, "
                                strSelectSQL &= "IIf(IsNull([判型]),'',[判型]) AS 判型1, "
                                strSelectSQL &= "IIf(IsNull([ID]),'',[ID]) AS ID1, "
                                strSelectSQL &= "IIf(IsNull([巻冊記号]),'',[巻冊記号]) AS 巻冊記号1, "
                                strSelectSQL &= "IIf(IsNull([TRCMARCNO]),'',[TRCMARCNO]) AS TRCMARCNO1, "
                                strSelectSQL &= "IIf(IsNull([付記事項]),'',[付記事項]) AS 付記事項1, "
                                strSelectSQL &= "IIf(IsNull([登録番号]),'',[登録番号]) AS 登録番号1, " & vbCrLf
                                strSelectSQL &= "IIf(IsNull([受入日]),'',[受入日]) AS 受入日1 " & vbCrLf
                                strSelectSQL &= "FROM Trcd " & vbCrLf
                                ' intMaxID is placed directly into the SQL as a number.
                                strSelectSQL &= "WHERE Trcd.ID = " & intMaxID


                                Try
                                    MyCommand.Connection = cn
                                    MyCommand.CommandText = strSelectSQL

                                    cn.Open()
                                    myReader = MyCommand.ExecuteReader()

                                    ' Read is not checked; if no row has that ID, the Item calls
                                    ' throw and the Catch below shows the error.
                                    myReader.Read()

                                    ' The 登録番号 position gets int連番 rather than the 登録番号1 value
                                    ' read from the row.
                                    Call Isert_Douitubon(myReader.Item("書名1"), myReader.Item("書名ふりがな1"), myReader.Item("著者名1"), myReader.Item("著者名ふりがな1"), myReader.Item("出版社1"), myReader.Item("ISBN1"), myReader.Item("出版年1"), myReader.Item("価格1"), myReader.Item("頁数1"), myReader.Item("叢書名等1"), myReader.Item("叢書名等かな1"), myReader.Item("分類記号1"), myReader.Item("別置記号1"), myReader.Item("図書記号1"), myReader.Item("内容紹介1"), myReader.Item("件名1"), myReader.Item("判型1"), myReader.Item("ID1"), myReader.Item("巻冊記号1"), myReader.Item("TRCMARCNO1"), myReader.Item("付記事項1"), int連番.ToString, myReader.Item("受入日1"))


                                Catch ex As Exception
                                    If Not cn Is Nothing Then cn.Close()
                                    MessageBox.Show(ex.ToString)
                                Finally
                                    If Not cn Is Nothing Then cn.Close()
                                End Try

                                ' lngPointer becomes MAX(ID) + 1: with MAX(ID) = 5, later tag
                                ' lines update ID 6, and the saved fixed-column values go to ID 5.
                                lngPointer += 1
                            Else
                                If ST_Moji_Code = 2 Then
                                    ' For ## files the value is everything from column 10 on.
                                    strTag = Mid(strLine, 10)
                                Else
                                    ' Other files start at column 12 and drop the final character:
                                    ' a slice "ABCD" becomes "ABC". When the line has fewer than
                                    ' 12 characters, Mid gives "" and Math.Max keeps the Left
                                    ' length at 0 instead of -1.
                                    strTag = Mid(strLine, 12)
                                    strTag = Trim(Strings.Left(strTag, Math.Max(Len(strTag) - 1, 0))) '就実用
                                End If
                                ' Both start as DBNull on every line, so a branch that sets
                                ' nothing (an ISBN of 15 or more characters) leaves the value null
                                ' until the type step.
                                varValue = DBNull.Value
                                varValue_sav = DBNull.Value
                                markTag = ""
                                ' Restart the search at TRCD_DAT(0).
                                ix = 0 : lngCount = 0

                                Do
                                    lngParaCount = 1 'タグのスタート位置は常に１
                                    ' For TRCD_Tag "251A01,251A02" (13 characters), slices at 1
                                    ' and 8 are compared and the loop stops at 15. A lone
                                    ' six-character tag is compared once, at position 1.
                                    Do While lngParaCount < Len(TRCD_DAT(lngCount).TRCD_Tag)
                                        If Mid(TRCD_DAT(lngCount).TRCD_Tag, lngParaCount, 6) = StrCheck Then
                                            ix = lngCount
                                            GoTo ExitFor
                                        End If
                                        lngParaCount += 7
                                    Loop
                                    ' Only entries 0 through 20 are searched, whatever number of
                                    ' mapping rows was loaded.
                                    lngCount += 1
                                Loop While lngCount <= 20
ExitFor:
                                ' With no match the search leaves lngCount at 21, so the line is
                                ' ignored entirely, including the writes and reset of the saved
                                ' fixed-column values.
                                If lngCount < 21 Then   'TRCD_DATに該当するタグが存在する時

                                    StatusBar1.Text = "[ " & lngPointer & " ] 件目  [ " & TRCD_DAT(ix).TRCD_Name & " ] 処理中 ..."
                                    StatusBar1.Refresh()

                                    ' This slice equals StrCheck, because it is the slice that
                                    ' matched.
                                    markTag = Mid(TRCD_DAT(ix).TRCD_Tag, lngParaCount, 6) 'マークタグの格納
                                    Select Case TRCD_DAT(ix).TRCD_Name

                                        Case "著者名"
                                            ' Each author line appends to 著者名マーク, which, unlike
                                            ' the other accumulators, is stored untrimmed. Lines
                                            ' "A" and "B" give " A" and then " A B"; because the
                                            ' write trims, the column becomes "A" and is then
                                            ' overwritten with "A B".
                                            varValue = 著者名マーク & " " & ChrChng(ChrChng(ChrChng(ChrChng(strTag, "〕", ""), "〔", ""), "／", " "), "∥", "／")
                                            著者名マーク = varValue
                                            GoTo ExitSelect

                                        Case "著者名ｶﾅ"
                                            ' The kana accumulators are narrowed to half-width
                                            ' before being stored, so all text appended later
                                            ' joins half-width text.
                                            varValue = 著者名ふりがなマーク & " " & ChrChng(ChrChng(strTag, "／", ""), "，", " ") 'マーク有
                                            著者名ふりがなマーク = Trim(StrConv(varValue, VbStrConv.Narrow))
                                            GoTo ExitSelect

                                        ' The short-kana names and the full names get identical
                                        ' handling, because after the first write of such a line
                                        ' the TRCD_DAT entry is renamed to the full name.
                                        Case "著者名ふりがな"
                                            varValue = 著者名ふりがなマーク & " " & ChrChng(ChrChng(strTag, "／", ""), "，", " ") 'マーク有
                                            著者名ふりがなマーク = Trim(StrConv(varValue, VbStrConv.Narrow))
                                            GoTo ExitSelect

                                        Case "書名ｶﾅ"
                                            varValue = 書名ふりがなマーク & " " & ChrChng(strTag, "／", "") 'マーク有
                                            書名ふりがなマーク = Trim(StrConv(varValue, VbStrConv.Narrow))
                                            GoTo ExitSelect

                                        Case "書名ふりがな"
                                            varValue = 書名ふりがなマーク & " " & ChrChng(strTag, "／", "") 'マーク有
                                            書名ふりがなマーク = Trim(StrConv(varValue, VbStrConv.Narrow))
                                            GoTo ExitSelect

                                        Case "叢書名等ｶﾅ"
                                            varValue = 叢書名等かなマーク & " " & ChrChng(strTag, "／", "") 'マーク有
                                            叢書名等かなマーク = Trim(StrConv(varValue, VbStrConv.Narrow))
                                            GoTo ExitSelect

                                        Case "叢書名等かな"
                                            varValue = 叢書名等かなマーク & " " & ChrChng(strTag, "／", "") 'マーク有
                                            叢書名等かなマーク = Trim(StrConv(varValue, VbStrConv.Narrow))
                                            GoTo ExitSelect

                                        Case "叢書名等"
                                            varValue = 叢書名等マーク & " " & strTag
                                            叢書名等マーク = Trim(varValue)
                                            GoTo ExitSelect

                                        Case "出版社"
                                            ' Both 出版社 tags write the same column, so the last 出版社
                                            ' line of a record decides what the column holds.
                                            If markTag = "271B01" Then  '発行地
                                                varValue = "(" & strTag & ")"   '電話番号等が記載されていることがある。
                                            Else                        '271B03
                                                varValue = strTag
                                            End If
                                            GoTo ExitSelect

                                        Case "価格"
                                            varValue = StrConv(ChrChng(strTag, "￥", ""), VbStrConv.Narrow)
                                            'メモ 「198」形式で読み込み。表示時「\198」に置換え。
                                            GoTo ExitSelect

                                        Case "分類記号"
                                            If IsDBNull(strTag) Then
                                                varValue = ""
                                                分類記号マーク = ""
                                            Else
                                                varValue = StrConv(strTag, VbStrConv.Narrow)
                                            End If
                                            GoTo ExitSelect

                                        Case "頁数"

                                            ' The two brackets are taken out in separate passes.
                                            varValue = ChrChng(strTag, "〔", "")
                                            varValue = ChrChng(varValue, "〕", "")

                                            GoTo ExitSelect

                                        Case "件名"
                                            ' Subjects accumulate with a full-width space between
                                            ' them. For 650A01 and 658A01, only the current
                                            ' subject is written, but the accumulator still grows,
                                            ' so a later subject with another tag writes the whole
                                            ' list.
                                            varValue = 件名マーク & "　" & Trim(ChrChng(ChrChng(strTag, "－", " "), "／", ""))
                                            件名マーク = Trim(varValue)
                                            If markTag = "650A01" Or markTag = "658A01" Then varValue = StrConv(ChrChng(ChrChng(strTag, "－", " "), "／", ""), VbStrConv.Narrow)
                                            GoTo ExitSelect

                                        Case "判型"
                                            ' ｐ is removed and the rest is narrowed to half-width.
                                            varValue = StrConv(ChrChng(strTag, "ｐ", ""), VbStrConv.Narrow)
                                            GoTo ExitSelect

                                        Case "ISBN"
                                            ' Only values shorter than 15 characters after
                                            ' trimming and narrowing are kept.
                                            If Len(StrConv(Trim(strTag), VbStrConv.Narrow)) < 15 Then
                                                varValue = StrConv(Trim(strTag), VbStrConv.Narrow)
                                            End If
                                            GoTo ExitSelect

                                        ' This saves the narrowed number so that the 登録番号 branch
                                        ' can compare against it.
                                        Case "TRCMARCNO"
                                            varValue = strTag
                                            登録番号sav = StrConv(strTag, VbStrConv.Narrow)

                                        Case "図書記号"
                                            varValue = ""

                                        Case "登録番号"
                                            ' The value comes from columns 10-18, but the
                                            ' comparison uses columns 11-18. On a match with the
                                            ' saved TRCMARCNO the number is written blank, and
                                            ' clearing 登録番号sav means only the first 登録番号 line
                                            ' after that number is compared.
                                            varValue = Trim(Mid(strLine, 10, 9))
                                            If 登録番号sav = Trim(Mid(strLine, 11, 8)) Then
                                                varValue = ""
                                            End If

                                            登録番号sav = ""
                                            ' Mid returns a String, so the 別置記号 (columns 19-20)
                                            ' and 分類記号 (columns 21-28) assignments happen on every
                                            ' 登録番号 line.
                                            If Not IsDBNull(Mid(strLine, 19, 2)) Then
                                                別置記号Sav = Trim(Mid(strLine, 19, 2))
                                            End If
                                            If Not IsDBNull(Mid(strLine, 21, 8)) Then
                                                分類記号Sav = Trim(Mid(strLine, 21, 8))
                                            End If
                                            Dim strType As String
                                            ' Columns 29-56 are split with MidB at 1-8, 9-18,
                                            ' 19-22 and 23-28 into the 図書記号, 巻冊記号, 受入日 and 価格
                                            ' values.
                                            strType = Mid(strLine, 29, 28)
                                            図書記号sav = Trim(MidB(strType, 1, 8))
                                            巻冊記号sav = Trim(MidB(strType, 9, 10))
                                            受入日sav = Trim(MidB(strType, 19, 4))
                                            価格sav = Trim(MidB(strType, 23, 6))

                                        Case "書名"
                                            ' Title lines accumulate the same way as the other
                                            ' marked fields, space-separated and trimmed.
                                            varValue = 書名マーク & " " & strTag
                                            書名マーク = Trim(varValue)

                                        Case Else
                                            ' Any other name writes the line's value unchanged.
                                            varValue = strTag
                                    End Select
ExitSelect:


                                    ' The field type from the mapping table decides the final
                                    ' form, after the name-specific step.
                                    Select Case TRCD_DAT(ix).TRCD_Type
                                        Case "ﾃｷｽﾄ型"
                                            If IsDBNull(varValue) Then
                                                varValue = ""
                                            End If
                                            ' Of the item flags, only 2 changes the value,
                                            ' narrowing it to half-width.
                                            Select Case TRCD_DAT(ix).TRCD_Item
                                                Case 0      '数値
                                                    varValue = varValue
                                                Case 1      '英数記号
                                                    varValue = varValue
                                                Case 2      '半角カナ
                                                    varValue = StrConv(varValue, VbStrConv.Narrow)
                                                Case Else

                                            End Select

                                        Case "数値型1"
                                            ' Val reads leading digits: "２５６" narrows to "256",
                                            ' and a value with trailing text such as "256p" still
                                            ' gives 256.
                                            varValue = Val(StrConv(varValue, VbStrConv.Narrow))

                                        Case "数値型2"
                                            ' strLine is free to reuse as scratch here, since this
                                            ' line has already been fully sliced.
                                            strLine = varValue
                                            strLine = varValue.replace("ｃ", "")
                                            strLine = ChrChng(ChrChng(strLine, "〔", ""), "〕", "")
                                            '------------------------------------------
                                            tmpStr = StrConv(Mid(Trim(strLine), 1, 4), VbStrConv.Narrow)
                                            ' "〔２００４〕" becomes "2004", and "2004/01/01" is a valid
                                            ' date, giving 2004. Text whose first four characters
                                            ' do not form a year gives DBNull, which is written as
                                            ' NULL.
                                            If IsDate(tmpStr & "/01/01") = True Then
                                                varValue = DateValue(tmpStr & "/01/01").Year
                                            Else
                                                varValue = DBNull.Value
                                            End If

                                        Case Else

                                    End Select


                                    ' When varValue_sav is empty as judged by NZC, it simply takes
                                    ' varValue; otherwise 分類記号マーク joins the two.
                                    If Len(NZC(varValue_sav, "")) = 0 Then
                                        varValue_sav = varValue
                                    Else
                                        varValue_sav = varValue_sav & 分類記号マーク & varValue
                                    End If
                                    Try
                                        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA" & "\TrcDB.mdb"

                                        ' The rename changes TRCD_DAT for the rest of the import,
                                        ' so the UPDATE names the Trcd column, and later status
                                        ' messages show the new name.
                                        Select Case TRCD_DAT(ix).TRCD_Name
                                            Case "書名ｶﾅ"
                                                TRCD_DAT(ix).TRCD_Name = "書名ふりがな"

                                            Case "著者名ｶﾅ"
                                                TRCD_DAT(ix).TRCD_Name = "著者名ふりがな"

                                            Case "叢書名等ｶﾅ"
                                                TRCD_DAT(ix).TRCD_Name = "叢書名等かな"

                                            Case "版年"
                                                TRCD_DAT(ix).TRCD_Name = "出版年"

                                        End Select
                                        strSQL = ""
                                        ' Like "数値型*" covers 数値型1 and 数値型2, whose values go into
                                        ' the SQL as they are: a year of 2004 on record 3 gives
                                        ' "UPDATE Trcd SET 出版年=2004 WHERE ID = 3".
                                        If TRCD_DAT(ix).TRCD_Type Like "数値型*" Then
                                            strSQL = "UPDATE Trcd SET " & TRCD_DAT(ix).TRCD_Name & "=" & If(IsDBNull(varValue_sav), "NULL", Trim(varValue_sav)) & " "
                                            strSQL = strSQL & "WHERE ID = " & lngPointer
                                            MyCommand.Parameters.Clear()
                                        Else
                                            ' Text values go through the positional "?" parameter.
                                            ' When IsNull reports the value as null, strSQL stays
                                            ' empty and the execute step below is skipped, though
                                            ' the connection is still opened and closed.
                                            If IsNull(varValue_sav) = False Then
                                                strSQL = "UPDATE Trcd SET " & TRCD_DAT(ix).TRCD_Name & "=? "
                                                strSQL = strSQL & "WHERE ID = " & lngPointer
                                                MyCommand.Parameters.Clear()
                                                MyCommand.Parameters.AddWithValue("?", Trim(varValue_sav))
                                            End If
                                        End If

                                        ' The same command object serves every statement in this
                                        ' method, so its connection and text are set again before
                                        ' each use.
                                        MyCommand.Connection = cn
                                        MyCommand.CommandText = strSQL

                                        cn.Open()
                                        If strSQL <> "" Then MyCommand.ExecuteNonQuery()
                                    Catch ex As Exception
                                        If Not cn Is Nothing Then cn.Close()
                                        MessageBox.Show(ex.ToString)
                                    Finally
                                        If Not cn Is Nothing Then cn.Close()
                                    End Try

                                    ' These saved values go to ID lngPointer - 1, which after a
                                    ' header line is the previous record's row and after the
                                    ' Isert_Douitubon branch is the MAX(ID) row. Errors in these
                                    ' six blocks are swallowed without a message.
                                    If IsNull(別置記号Sav) = False Then
                                        Try
                                            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                                            '2つ以上あればそろえる
                                            strSQL = "UPDATE Trcd SET " & "別置記号" & "=? "
                                            strSQL = strSQL & "WHERE ID = " & lngPointer - 1
                                            MyCommand.Parameters.Clear()
                                            MyCommand.Parameters.AddWithValue("?", Trim(別置記号Sav))

                                            MyCommand.CommandText = strSQL

                                            cn.Open()
                                            MyCommand.ExecuteNonQuery()
                                        Catch ex As Exception
                                            If Not cn Is Nothing Then cn.Close()
                                        Finally
                                            If Not cn Is Nothing Then cn.Close()
                                        End Try
                                    End If
                                    If IsNull(分類記号Sav) = False Then
                                        Try
                                            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                                            '2つ以上あればそろえる
                                            strSQL = "UPDATE Trcd SET " & "分類記号" & "=? "
                                            strSQL = strSQL & "WHERE ID = " & lngPointer - 1
                                            MyCommand.Parameters.Clear()
                                            MyCommand.Parameters.AddWithValue("?", Trim(分類記号Sav))

                                            MyCommand.CommandText = strSQL

                                            cn.Open()
                                            MyCommand.ExecuteNonQuery()
                                        Catch ex As Exception
                                            If Not cn Is Nothing Then cn.Close()
                                        Finally
                                            If Not cn Is Nothing Then cn.Close()
                                        End Try
                                    End If
                                    If IsNull(図書記号sav) = False Then
                                        Try
                                            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                                            '2つ以上あればそろえる
                                            strSQL = "UPDATE Trcd SET " & "図書記号" & "=? "
                                            strSQL = strSQL & "WHERE ID = " & lngPointer - 1
                                            MyCommand.Parameters.Clear()
                                            MyCommand.Parameters.AddWithValue("?", Trim(図書記号sav))

                                            MyCommand.CommandText = strSQL

                                            cn.Open()
                                            MyCommand.ExecuteNonQuery()
                                        Catch ex As Exception
                                            If Not cn Is Nothing Then cn.Close()
                                        Finally
                                            If Not cn Is Nothing Then cn.Close()
                                        End Try
                                    End If
                                    If IsNull(巻冊記号sav) = False Then
                                        Try
                                            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                                            '2つ以上あればそろえる
                                            strSQL = "UPDATE Trcd SET " & "巻冊記号" & "=? "
                                            strSQL = strSQL & "WHERE ID = " & lngPointer - 1
                                            MyCommand.Parameters.Clear()
                                            MyCommand.Parameters.AddWithValue("?", Trim(巻冊記号sav))

                                            MyCommand.CommandText = strSQL

                                            cn.Open()
                                            MyCommand.ExecuteNonQuery()
                                        Catch ex As Exception
                                            If Not cn Is Nothing Then cn.Close()
                                        Finally
                                            If Not cn Is Nothing Then cn.Close()
                                        End Try
                                    End If
                                    If IsNull(受入日sav) = False Then
                                        Try
                                            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                                            '2つ以上あればそろえる
                                            strSQL = "UPDATE Trcd SET " & "受入日" & "=? "
                                            strSQL = strSQL & "WHERE ID = " & lngPointer - 1
                                            MyCommand.Parameters.Clear()
                                            MyCommand.Parameters.AddWithValue("?", Trim(受入日sav))

                                            MyCommand.CommandText = strSQL

                                            cn.Open()
                                            MyCommand.ExecuteNonQuery()
                                        Catch ex As Exception
                                            If Not cn Is Nothing Then cn.Close()
                                        Finally
                                            If Not cn Is Nothing Then cn.Close()
                                        End Try
                                    End If
                                    If Not mdlComm.IsNull(価格sav) Then

                                        Try
                                            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                                            '2つ以上あればそろえる
                                            strSQL = "UPDATE Trcd SET " & "価格" & "=? "
                                            strSQL = strSQL & "WHERE ID = " & lngPointer - 1
                                            MyCommand.Parameters.Clear()
                                            MyCommand.Parameters.AddWithValue("?", Trim(価格sav))

                                            MyCommand.CommandText = strSQL

                                            cn.Open()
                                            MyCommand.ExecuteNonQuery()

                                        Catch ex As Exception
                                            If Not cn Is Nothing Then cn.Close()
                                        Finally
                                            If Not cn Is Nothing Then cn.Close()
                                        End Try
                                    End If
                                    別置記号Sav = ""
                                    分類記号Sav = ""
                                    図書記号sav = ""
                                    巻冊記号sav = ""
                                    受入日sav = ""
                                    価格sav = ""

                                End If

                            End If

                        Else
                            書名マーク = ""
                            書名ふりがなマーク = ""
                            叢書名等マーク = ""
                            叢書名等かなマーク = ""
                            著者名マーク = ""
                            著者名ふりがなマーク = ""
                            件名マーク = ""


                            ' The accumulators were cleared just above, so marked fields restart
                            ' for each record, and this header's row takes the next ID.
                            lngPointer = lngPointer + 1

                            Try
                                MyCommand.Parameters.Clear()
                                cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; " & "Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"

                                ' Only ID is inserted; the tag lines that follow fill the other
                                ' columns by UPDATE.
                                strSQL = "INSERT INTO TRCD (ID) VALUES(" & lngPointer & ")"

                                MyCommand.Connection = cn
                                MyCommand.CommandText = strSQL

                                cn.Open()
                                myReader = MyCommand.ExecuteReader()
                            Catch ex As Exception
                                ' A failed insert is not reported, and later UPDATEs for this ID
                                ' then match no row.
                                If Not cn Is Nothing Then cn.Close()
                            Finally
                                If Not cn Is Nothing Then cn.Close()
                            End Try

                        End If
                    Loop
                    FileClose(ReadID)

                End If

            End If

            ' Reached also when Dir found no file, because this call sits outside the length
            ' check.
            Call CreateDG_MeiboList()

            ' CreateDG_MeiboList2 is called only when tblDate is still empty after
            ' CreateDG_MeiboList.
            If tblDate.Rows.Count = 0 Then Call CreateDG_MeiboList2()

            Me.Cursor = Cursors.Arrow
            StatusBar1.Text = ""
            StatusBar1.Refresh()

            MessageBox.Show("TRCDデータ取込みを終了しました。", "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            StatusBar1.Text = ""
            StatusBar1.Refresh()
            ' Any exception that reaches here, including the rethrows from the mapping load and
            ' the table clear, ends the import with the file closed and the cursor restored.
            FileClose(ReadID)
            Me.Cursor = Cursors.Arrow
            MessageBox.Show("TRCDデータ取込み異常終了しました。", "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub


#End Region


End Class
