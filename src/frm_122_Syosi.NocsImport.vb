' Imports a NOCS-format MARC text file into the MarcData table of NocsBook.mdb, and holds the
' other handlers and helpers of this form. GetNocsData lets the user pick a file, copies it to
' BOOKDATA\Nocs.txt under the program folder and checks that its first line starts with "001".
' Only then does it call GetNocsMarcData, which reads that fixed copy. GetNocsMarcData loads the
' tag-to-column map from Nocs_Marc into the form-level Nocs_DAT array and empties MarcData. It
' then inserts one row for each "001" line and writes each later subfield into its mapped column
' with a separate UPDATE. The remaining members are a TRCD insert into TrcDB.mdb, a byte-based
' Shift_JIS substring, a character replacer and form events.
Option Strict Off
Option Explicit On
Imports System.text
Imports System.Windows.Forms
Imports System.Data.OleDb

Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    ''================================================================================
    '''　機能：ﾉｯｸスデータを取り込む
    '''　引数：
    '''　戻値：0…取込中止，>0…取込件数
    '''================================================================================
    '''<summary>
    ''' ﾉｯｸスデータを取り込む
    ''' </summary>
    ''' <returns>取込件数(0:取込中止)</returns>
    ''' <remarks></remarks>
    Private Function GetNocsData() As Integer
        Dim intRecCnt As Integer 'MARCデータへ登録したデータ数
        Dim objFD As New System.Windows.Forms.OpenFileDialog
        Dim strFILE_NAME As String  'MARCデータのファイル名
        Dim Mdbp As String          'MARCデータのファイル名（パス付、コピー先）
        Dim intFD As Long           'ﾌｧｲﾙ番号
        Dim strLine As String       'MARCデータの１行
        ' The result is set to 9 here and nothing later assigns it, so each exit returns 9,
        ' including the early exits after a failed format check.
        GetNocsData = 9            '正常終了:常に９
        'ﾌｧｲﾙ選択ﾀﾞｲｱﾛｸﾞを開いて取り込み対象のMARCファイルを指定する
        objFD.Title = "データを指定してください。"
        ' The dialog result is not read. A cancelled dialog leaves FileName empty, so the Len test
        ' below is what skips the whole import.
        objFD.ShowDialog()
        If Len(objFD.FileName) > 0 Then
            ' Dir returns only the file-name part when the file exists and "" otherwise. The
            ' result is used below as the gate before GetNocsMarcData runs.
            strFILE_NAME = Dir(objFD.FileName)
            Refresh()
            StatusBar1.Text = "[ " & objFD.FileName & " ] を読み込みを準備中..."
            StatusBar1.Refresh()
            'MARCデータはｶﾚﾝﾄﾃﾞｨﾚｸﾄﾘの"BOOKDATA"ﾌｫﾙﾀﾞにあることを前提とする
            Mdbp = Application.StartupPath & "\BOOKDATA\Nocs.txt"
            ' GetNocsMarcData reads this fixed path, not the chosen file, so the copy must finish
            ' before that call. The copy overwrites the previous import's file.
            System.IO.File.Delete(Mdbp)                    '元のにｺﾋﾟｰ上書き
            System.IO.File.Copy(objFD.FileName, Mdbp, True) '　をする
            Me.Cursor = Cursors.WaitCursor
            'ﾌｧｲﾙを開いて本当にﾉｯｸｽのものかチェック
            intFD = FreeFile()
            FileOpen(intFD, Mdbp, OpenMode.Input)
            ' For an empty file strLine stays Nothing. In VB, Nothing compares equal to "", so an
            ' empty file is rejected by the same test as an empty first line.
            If Not EOF(intFD) Then strLine = LineInput(intFD)
            If strLine = "" Then                          '1行目が空行ならだめ！
                MsgBox("Nocsのファイルではありません。", MsgBoxStyle.Critical, "Nocs取り込みエラー")
                FileClose(intFD)
                Exit Function                             '次へ処理          2011/10/18   Ok
            End If
            'ﾉｯｸスのファイルは１行目が"001"で始まる
            If Mid(strLine, 1, 3) <> "001" Then
                MsgBox("ファイル形式が「Nocs」ではありません。", MsgBoxStyle.Critical, "Nocs取り込みエラー")
                FileClose(intFD)
                Exit Function
            End If
            ' The file is closed here because GetNocsMarcData reopens the same path under a new
            ' FreeFile number.
            FileClose(intFD)
            If Len(strFILE_NAME) > 0 Then
                intRecCnt = GetNocsMarcData()
                If intRecCnt = 0 Then
                    Exit Function                             '次へ処理          2011/10/18   Ok
                End If
            End If
        End If
    End Function
    ''================================================================================
    '''　機能：ﾉｯｸスデータを取り込む
    '''　引数：
    '''　戻値：0…取込中止，>0…取込件数
    '''================================================================================
    ''' <summary>
    ''' ノックスからの取込
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetNocsMarcData() As Integer
        ' Builds MarcData from Nocs.txt in three database steps followed by one pass over the
        ' file. First it counts the map rows and loads the mapped ones into Nocs_DAT, then it
        ' clears MarcData. After that, each "001" line starts a record row keyed by TRCMARCNO.
        ' Each other line is split into "$" subfields, and each subfield whose tag plus code
        ' matches a map entry becomes a one-column UPDATE on that row.
        Dim intMARC As Long         'ﾉｯｸスﾏｽﾀｰのﾚｺｰﾄﾞ数
        Dim intREC_CNT As Long      'ﾉｯｸスﾏｽﾀｰのﾚｺｰﾄﾞ数
        Dim flg As Integer          'MARCデータ存在フラグ
        Dim flg001 As Integer
        Dim strSQL As String        'SQL作業用
        Dim Da_RecCnt_Nocs As Long  'ﾉｯｸスﾃｰﾌﾞﾙの書名チェック用レコード数
        Dim rs_Dat As OleDbDataReader   'レコードセットオブジェクト
        Dim String_001 As String    'MARC 001フィールド
        Dim String_txt As String       '書名用文字列
        Dim strREC_ID As String     '１レコード内タグ名
        Dim strREC_ID3 As String    '１レコード内タグ名３桁
        Dim Nocs_Name As String     'ﾉｯｸス項目名(Nocsﾃｰﾌﾞﾙから引き当て)
        Dim WK_Nocs_Name As String  '項目名(ﾖﾐｺﾐ用ﾜｰｸ)
        Dim intI As Long
        Dim intREC_CNT2 As Long
        Dim WK_Data As String
        Dim intUBOUND As Long
        Dim WK_Nocs_Name_B As String
        Dim strLINE As String       'MARCデータ１行
        Dim WK_Data2 As String
        Dim intFD As Long	        'ﾌｧｲﾙ番号
        Dim conn As New OleDbConnection
        Dim cm As New OleDbCommand
        Dim ArySentence() As String
        'ﾉｯｸスデータを書籍MARCから取り込む
        GetNocsMarcData = 9         '正常終了:常に９
        'ｶﾚﾝﾄﾃﾞｨﾚｸﾄﾘの"BOOKDATA\Nocs.txt"にあることを前提とする
        Nocs_Name = ""
        Refresh()
        Dim NocsPath As String = Application.StartupPath & "\BOOKDATA\Nocs.txt"
        'ﾉｯｸスﾃｰﾌﾞﾙを読み込み
        Dim NocsMastDat As New DataTable
        ' This counts all Nocs_Marc rows, including rows whose FieldName is null, and the count
        ' bounds the map scan further down. If this query fails, intREC_CNT stays 0, rows are
        ' still inserted for each 001 line, but no field is ever written.
        strSQL = "select count(1) as CNT from Nocs_Marc;"
        Try

            ' Each block reuses the same conn and cm and sets its own connection string and
            ' command text. The Finally of every block closes conn so that the next block can open
            ' it again.
            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\BOOKDATA\NocsBook.mdb"
            cm.Connection = conn
            cm.CommandText = strSQL
            conn.Open()
            rs_Dat = cm.ExecuteReader()
            If rs_Dat.HasRows = False Then

            Else
                rs_Dat.Read()
                intREC_CNT = rs_Dat("CNT")


            End If
        Catch ex As Exception
            If conn IsNot Nothing Then
                conn.Close()
            End If
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try


        strSQL = ""
        strSQL &= "SELECT Nocs_Marc.FieldName, Nocs_Marc.TagName, * FROM Nocs_Marc "
        strSQL &= "WHERE(((Nocs_Marc.FieldName) Is Not Null)) "
        Try

            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\BOOKDATA\NocsBook.mdb"
            cm.Connection = conn
            cm.CommandText = strSQL
            conn.Open()
            rs_Dat = cm.ExecuteReader()

            If rs_Dat.HasRows = False Then

            Else
                intMARC = 0
                ' Nocs_DAT is filled from index 0 in reader order, with only the rows that have a
                ' FieldName. NZC turns a null TagName, FieldName or Type into "" and a null ZenHan
                ' into 0. A Nocs_IME of 0 switches on the narrowing step in the STRING case.
                Do Until rs_Dat.Read() = False
                    With Nocs_DAT(intMARC)
                        .Nocs_Tag = NZC(rs_Dat.Item("TagName"), "")
                        .Nocs_Name = NZC(rs_Dat.Item("FieldName"), "")
                        .Nocs_Type = NZC(rs_Dat.Item("Type"), "")
                        .Nocs_IME = NZC(rs_Dat.Item("ZenHan"), 0)
                    End With
                    intMARC = intMARC + 1
                Loop
            End If
        Catch ex As Exception
            If conn IsNot Nothing Then
                conn.Close()
            End If
            MessageBox.Show(ex.ToString())
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try

        Try

            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\BOOKDATA\NocsBook.mdb"
            ' MarcData is emptied before the file is read, so the 001 lookup below finds an
            ' existing row only when the same number appeared earlier in this same file.
            strSQL = "DELETE * FROM MarcData;"
            cm.Connection = conn
            cm.CommandText = strSQL
            conn.Open()
            rs_Dat = cm.ExecuteReader()
        Catch ex As Exception
            If conn IsNot Nothing Then
                conn.Close()
            End If
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try


        String_txt = ""
        intFD = FreeFile()
        FileOpen(intFD, NocsPath, OpenMode.Input)
        StatusBar1.Text = "[ " & NocsPath & " ] を読み込み中..."
        StatusBar1.Refresh()
        intREC_CNT2 = 0
        Do Until EOF(intFD)
            strLINE = ""
            strREC_ID = ""
            strLINE = LineInput(intFD)
            ' Lines are trimmed and blank ones skipped. The first three characters are the tag and
            ' the rest is the data; for example, "001123456" gives the tag "001" and the key
            ' "123456".
            strLINE = Trim(strLINE)

            If strLINE <> "" Then
                WK_Data = Strings.Left(strLINE, 3)
                WK_Data2 = Mid(strLINE, 4)

                Select Case WK_Data
                    Case "001"
                        intREC_CNT2 = intREC_CNT2 + 1
                        StatusBar1.Text = "[ " & intREC_CNT2 & " ] 件目　処理中 ..."
                        StatusBar1.Refresh()
                        ' String_001 is the key for every following tag line until the next 001
                        ' line, and the title text starts again for the new record.
                        String_001 = WK_Data2
                        String_txt = ""
                        '実処理
                        strSQL = "select * from MarcData where TRCMARCNO=?;"
                        Try

                            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\NocsBook.mdb"
                            cm.Connection = conn
                            cm.CommandText = strSQL
                            cm.Parameters.Clear()
                            cm.Parameters.AddWithValue("@TRCMARCNO", String_001)
                            conn.Open()
                            rs_Dat = cm.ExecuteReader()

                            If rs_Dat.HasRows = False Then
                                flg = 0
                            Else
                                rs_Dat.Read()
                                flg = 1
                            End If
                        Catch ex As Exception
                            If conn IsNot Nothing Then
                                conn.Close()
                            End If
                            MessageBox.Show(ex.ToString())

                        Finally
                            If conn IsNot Nothing Then
                                conn.Close()
                            End If
                        End Try


                        If flg = 0 Then
                            '新規
                            '001のみ
                            strSQL = "INSERT INTO MarcData (TRCMARCNO) "
                            strSQL = strSQL & "VALUES(?)"

                            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\NocsBook.mdb"
                            cm.Connection = conn
                            Try
                                cm.CommandText = strSQL
                                cm.Parameters.Clear()
                                cm.Parameters.AddWithValue("@TRCMARCNO", String_001)
                                conn.Open()
                                cm.ExecuteNonQuery()
                            Catch ex As Exception
                                MessageBox.Show(ex.ToString())
                                conn.Close()
                            Finally
                                If conn IsNot Nothing Then
                                    conn.Close()
                                End If
                            End Try


                            If conn IsNot Nothing Then
                                conn.Close()
                            End If
                        End If
                        '書影/TRCMARC変換
                    Case Else
                        '書影/TRCMARC変換
                        If flg = 0 Then
                            strSQL = "select * from MarcData where TRCMARCNO=?;"
                            Try

                                conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\NocsBook.mdb"
                                cm.Connection = conn
                                cm.CommandText = strSQL
                                cm.Parameters.Clear()
                                cm.Parameters.AddWithValue("@TRCMARCNO", String_001)
                                conn.Open()
                                rs_Dat = cm.ExecuteReader()

                                If rs_Dat.HasRows = False Then
                                    flg001 = 2
                                Else
                                    rs_Dat.Read()
                                    flg001 = 1
                                End If
                            Catch ex As Exception
                                If conn IsNot Nothing Then
                                    conn.Close()
                                End If
                                MessageBox.Show(ex.ToString())
                            Finally
                                If conn IsNot Nothing Then
                                    conn.Close()
                                End If
                            End Try

                        End If
                        If flg001 = 1 Then
                            'レコード単位
                            ArySentence = Split(strLINE, "$")
                            strREC_ID = ArySentence(0)
                            '実処理

                            intUBOUND = UBound(ArySentence)
                            For intI = 1 To intUBOUND
                                ' The tag and the subfield code form the lookup key, for example
                                ' "251" and "A" give "251A", which is compared with Nocs_Tag.
                                strREC_ID3 = strREC_ID & Mid(ArySentence(intI), 1, 1)


                                ' The scan runs over intREC_CNT entries, the full row count from
                                ' the first query, and the Nocs_Name test skips entries without a
                                ' name. Each matching map entry issues its own UPDATE, so one
                                ' subfield can fill several columns.
                                For Da_RecCnt_Nocs = 0 To intREC_CNT - 1
                                    WK_Nocs_Name = Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name
                                    If Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name <> "" And Nocs_DAT(Da_RecCnt_Nocs).Nocs_Tag = strREC_ID3 Then
                                        StatusBar1.Text = "[ " & intREC_CNT2 & " ] 件目　[" & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name & "]　処理中 ..."
                                        StatusBar1.Refresh()


                                        Try

                                            ' OleDb binds "?" placeholders by position. The
                                            ' parameters are cleared first and the column value is
                                            ' added before the key at the end, matching the order
                                            ' of the two placeholders in the statement.
                                            strSQL = "UPDATE MarcData SET "
                                            cm.Parameters.Clear()
                                            '項目毎
                                            Select Case UCase(Nocs_DAT(Da_RecCnt_Nocs).Nocs_Type)
                                                Case "DATE"
                                                    strSQL = strSQL & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name & "=? "
                                                    ' DATE keeps characters 2 to 5 as a number; for
                                                    ' example, "D20140812" gives "2014" and then 2014.
                                                    ' CLng throws on non-digits, and that exception is
                                                    ' caught below, so the field is left unwritten
                                                    ' without a message.
                                                    cm.Parameters.AddWithValue("@" & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name, CLng((Mid(ArySentence(intI), 2, 4))))
                                                Case "LONG"
                                                    strSQL = strSQL & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name & "=? "
                                                    ' LONG converts the whole subfield after its code
                                                    ' letter, for example "P320" gives 320.
                                                    cm.Parameters.AddWithValue("@" & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name, CLng((Mid(ArySentence(intI), 2))))
                                                Case "DOUBLE"
                                                    ' DOUBLE drops "円" and passes the rest as a string;
                                                    ' for example, "P1500円" gives "1500".
                                                    ArySentence(intI) = Replace(ArySentence(intI), "円", "")
                                                    strSQL = strSQL & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name & "=? "
                                                    cm.Parameters.AddWithValue("@" & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name, Mid(ArySentence(intI), 2))
                                                Case "STRING"
                                                    'MARC誘導制御記号対策   2014/08/12
                                                    '０．先頭1byte分離	済
                                                    '１．コンマ>＞全角スペース　Ok(～中心)
                                                    '２．￥＄¥＄@>＞全角スペース　＄は除く
                                                    '３．分離文字変換＞；＞全角スペース　okこれ以外の分離文字はなしと断定"；"
                                                    '４．アスキーコードチェック　コンマシングルクォーテーションのみチェック
                                                    ArySentence(intI) = Replace(ArySentence(intI), "，", " ") '１．
                                                    ArySentence(intI) = Replace(ArySentence(intI), "$", " ") '２．
                                                    ArySentence(intI) = Replace(ArySentence(intI), "；", " ") '３．
                                                    ArySentence(intI) = Replace(ArySentence(intI), "∥", " ") '３．
                                                    ArySentence(intI) = Replace(ArySentence(intI), """", " ") '３．
                                                    ArySentence(intI) = Replace(ArySentence(intI), "'", " ") '３．
                                                    ' When the ZenHan value is 0, full-width text is
                                                    ' narrowed first. Quotes, commas and "^" that only
                                                    ' appear after narrowing are then replaced too.
                                                    If Nocs_DAT(Da_RecCnt_Nocs).Nocs_IME = 0 Then
                                                        ArySentence(intI) = StrConv(ArySentence(intI), VbStrConv.Narrow) '全角変換　関数
                                                        ArySentence(intI) = Replace(ArySentence(intI), "'", " ") '４．
                                                        ArySentence(intI) = Replace(ArySentence(intI), ",", " ") '４．
                                                        ArySentence(intI) = Replace(ArySentence(intI), """", " ") '４．
                                                        ArySentence(intI) = Replace(ArySentence(intI), "^", " ") '４．
                                                    End If
                                                    If Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name = "分類記号" Then
                                                        ' The code letter is dropped and only the numeric
                                                        ' tail is kept; for example, "ANDC913.6" becomes
                                                        ' "NDC913.6", and fncBunruiChk turns that into
                                                        ' "913.6".
                                                        ArySentence(intI) = fncBunruiChk(Mid(ArySentence(intI), 2))
                                                        ' InStr with an empty search text returns 1, so an
                                                        ' empty classification, one that had no numeric
                                                        ' tail, adds no column. "913.6" is not found in
                                                        ' "分類記号", so InStr gives 0 and the value is bound.
                                                        If InStr(1, Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name, LTrim(ArySentence(intI))) = 0 Or IsNull(InStr(1, Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name, LTrim(ArySentence(intI)))) Then
                                                            strSQL = strSQL & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name & "=? "
                                                            cm.Parameters.AddWithValue("@" & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name, LTrim(ArySentence(intI)))
                                                        End If
                                                    Else
                                                        If Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name = "書名" Then
                                                            String_txt = String_txt & Mid(ArySentence(intI), 2) & "　"
                                                            strSQL = strSQL & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name & "=? "
                                                            cm.Parameters.AddWithValue("@" & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name, String_txt)
                                                        Else
                                                            strSQL = strSQL & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name & "=? "
                                                            cm.Parameters.AddWithValue("@" & Nocs_DAT(Da_RecCnt_Nocs).Nocs_Name, Mid(ArySentence(intI), 2))
                                                        End If
                                                    End If

                                            End Select
                                            ' The key parameter is added after the value so that
                                            ' it binds to this last placeholder.
                                            strSQL = strSQL & "WHERE TRCMARCNO=?"
                                            cm.Connection = conn
                                            cm.CommandText = strSQL
                                            cm.Parameters.AddWithValue("@TRCMARCNO", String_001)
                                            conn.Open()
                                            cm.ExecuteNonQuery()
                                        Catch ex As Exception
                                            If conn IsNot Nothing Then
                                                conn.Close()
                                            End If
                                        Finally
                                            If conn IsNot Nothing Then
                                                conn.Close()
                                            End If
                                        End Try


                                        ' Resetting flg makes the next tag line look the row up
                                        ' again before it is applied.
                                        flg = 0
                                    End If
                                    WK_Nocs_Name_B = WK_Nocs_Name
                                Next
                            Next
                            ' flg001 is cleared after each applied line, so every following line
                            ' needs its own lookup result.
                            flg001 = 0
                        End If

                End Select
            End If
        Loop
        '書影変換終
        FileClose(intFD)
        Exit Function

    End Function
    ''' <summary>
    ''' Returns the longest tail of inData that IsNumeric accepts, found by trying start positions
    ''' from the left. For example, "NDC913.6" gives "913.6" and "A1B2" gives "2". The result is ""
    ''' when there is no numeric tail or when the input is empty.
    ''' </summary>
    Private Function fncBunruiChk(ByVal inData As String) As String
        Dim index As Integer
        Dim outwork As String
        Dim TmpSt As String
        TmpSt = ""
        outwork = ""
        For index = 1 To Len(inData)
            If IsNumeric(Mid(inData, index)) = True Then
                outwork = Mid(inData, index)
                ' Setting index to the end makes Next leave the loop after the first, and so
                ' longest, numeric tail.
                index = Len(inData)
            End If
        Next
        fncBunruiChk = outwork

        Exit Function

    End Function
    ''' <summary>
    ''' Inserts one book row into TRCD in TrcDB.mdb with an ID one higher than the one passed in. It
    ''' returns True on success. On any exception inside the Try it shows the exception text and
    ''' returns False.
    ''' </summary>
    Private Function Isert_Douitubon(ByVal IN_書名 As String, ByVal IN_書名ふりがな As String,
                                     ByVal IN_著者名 As String, ByVal IN_著者名ふりがな As String,
                                     ByVal IN_出版社 As String, ByVal IN_ISBN As String,
                                     ByVal IN_出版年 As String, ByVal IN_価格 As String, ByVal IN_頁数 As String,
                                     ByVal IN_叢書名等 As String, ByVal IN_叢書名等かな As String,
                                     ByVal IN_分類記号 As String, ByVal IN_別置記号 As String,
                                     ByVal IN_図書記号 As String, ByVal IN_内容紹介 As String,
                                     ByVal IN_件名 As String, ByVal IN_判型 As String,
                                     ByVal IN_ID As String, ByVal IN_巻冊記号 As String,
                                     ByVal IN_TRCMARCNO As String, ByVal IN_付記事項 As String,
                                     ByVal IN_登録番号 As String, ByVal IN_受入日 As String) As Boolean

        Dim conn As New OleDbConnection
        Dim cm As New OleDbCommand
        Dim strSQL As String
        '分冊からの作成のため、登録番号の最大でない場合がある
        IN_ID = CDbl(IN_ID) + 1
        strSQL = "INSERT INTO TRCD (書名,書名ふりがな,"
        strSQL = strSQL & "著者名,著者名ふりがな,"
        strSQL = strSQL & "出版社,ISBN,"
        strSQL = strSQL & "出版年,価格,頁数,"
        strSQL = strSQL & "叢書名等,叢書名等かな,"
        strSQL = strSQL & "分類記号,別置記号,"
        strSQL = strSQL & "図書記号,内容紹介,"
        strSQL = strSQL & "件名,判型,"
        strSQL = strSQL & "ID,巻冊記号,"
        strSQL = strSQL & "TRCMARCNO,付記事項,"
        strSQL = strSQL & "登録番号,受入日) "
        ' There are 23 placeholders for the 23 columns. OleDb binds them by position, so the
        ' AddWithValue calls below must keep exactly the order of the column list.
        strSQL = strSQL & "VALUES(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        cm.Parameters.AddWithValue("@書名", IN_書名)
        cm.Parameters.AddWithValue("@書名ふりがな", IN_書名ふりがな)
        cm.Parameters.AddWithValue("@著者名", IN_著者名)
        cm.Parameters.AddWithValue("@著者名ふりがな", IN_著者名ふりがな)
        cm.Parameters.AddWithValue("@出版社", IN_出版社)
        cm.Parameters.AddWithValue("@ISBN", IN_ISBN)
        cm.Parameters.AddWithValue("@出版年", IN_出版年)
        cm.Parameters.AddWithValue("@価格", IN_価格)
        cm.Parameters.AddWithValue("@頁数", IN_頁数)

        cm.Parameters.AddWithValue("@叢書名等", IN_叢書名等)
        cm.Parameters.AddWithValue("@叢書名等かな", IN_叢書名等かな)

        cm.Parameters.AddWithValue("@分類記号", IN_分類記号)
        cm.Parameters.AddWithValue("@別置記号", IN_別置記号)

        cm.Parameters.AddWithValue("@図書記号", IN_図書記号)
        cm.Parameters.AddWithValue("@内容紹介", IN_内容紹介)

        cm.Parameters.AddWithValue("@件名", IN_件名)
        cm.Parameters.AddWithValue("@判型", IN_判型)

        cm.Parameters.AddWithValue("@ID", IN_ID)
        cm.Parameters.AddWithValue("@巻冊記号", IN_巻冊記号)

        cm.Parameters.AddWithValue("@TRCMARCNO", IN_TRCMARCNO)
        cm.Parameters.AddWithValue("@付記事項", IN_付記事項)

        cm.Parameters.AddWithValue("@登録番号", IN_登録番号)
        cm.Parameters.AddWithValue("@受入日", IN_受入日)
        conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" &
            Application.StartupPath & "\Bookdata\TrcDB.mdb"

        cm.Connection = conn
        Try
            cm.CommandText = strSQL

            conn.Open()
            cm.ExecuteNonQuery()
            ' Finally still runs after Return, so the connection is closed on both outcomes.
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
            conn.Close()
            Return False
        Finally
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Replaces a DBNull field with a default value. The parameters and result are untyped Objects,
    ''' so the type of the default decides the type of the result; for example, a null ZenHan with
    ''' the default 0 gives 0.
    ''' </summary>
    Private Function NZC(ByVal InChr, ByVal OutChr)
        'フィールドがDbNullの場合代入文字(OutChr)を返す'
        If IsDBNull(InChr) Then
            NZC = OutChr
        Else
            NZC = InChr
        End If

    End Function
    '文字を置換するルーチン
    '引数は被変換文字列、変換文字、入替文字
    Private Function ChrChng(ByVal Instring As String, ByVal Chchr As String, ByVal Chgchr As String)
        ' Returns "" for an empty input. Each character equal to Chchr becomes Chgchr;
        ' otherwise a comma becomes a space and a single quote is dropped. Example: ("a，b'c", "b",
        ' "B") gives "a Bc".
        Dim Li_Length As Long      '対象文字列の桁数
        Dim intI As Long           'ループカウンター用
        Dim strOut As String       'WORKの標題・著者・内容（不要文字の次の文字以降）
        Dim strSubDiv As String    '【】内の文字列（スペース区切り文字列）
        'WORK初期化
        Li_Length = Len(Instring)

        'WORKの標題・著者・内容をbyte数分ループ（先頭1文字目から始める）
        If Li_Length = 0 Then
            Return ""
        End If


        ' Len and Mid count characters here, not bytes, so a full-width character is handled in a
        ' single step.
        For intI = 1 To Li_Length


            '1BYTE ずつ切り出し
            strSubDiv = ""
            strSubDiv = Mid(Instring, intI, 1)

            ' The Chchr test comes before the narrowing, so a character asked for by the caller is
            ' replaced by Chgchr even when it is a comma or a quote.
            If strSubDiv = Chchr Then
                strOut = strOut & Chgchr
            Else

                Select Case StrConv(strSubDiv, VbStrConv.Narrow)
                    Case ","   'コンマ削って
                        strOut = strOut & " "
                    Case "'"   'シングルクォート削る
                        ' strOut starts as Nothing. A dropped quote leaves it unchanged, and an
                        ' input made only of quotes returns "" through this branch.
                        If strOut Is Nothing Then
                            strOut = ""
                        Else
                            strOut = strOut
                        End If

                    Case Else
                        strOut = strOut & strSubDiv

                End Select

            End If

        Next intI

        ChrChng = strOut


    End Function
    ''' <summary>
    ''' The barcode button is disabled whenever this radio button is clicked, before the shared
    ''' rad_click handling runs.
    ''' </summary>
    Private Sub rad_Syosi_Click(sender As Object, e As System.EventArgs) Handles rad_Syosi.Click
        '書影チェック　ボタン　＝使用不可
        but_CD.Enabled = False
        rad_click()
    End Sub

    Private Sub but_Tooli_Click(sender As System.Object, e As System.EventArgs) Handles but_Tooli.Click
        Dim FRM As New frm_Tooli
        FRM.ShowDialog()
    End Sub

    ''' <summary>
    ''' On closing, the chosen source is reported to the receiving form: 2 for either TRC option and
    ''' 1 for rad_Syosi. With any other choice, chkMarc is left as it was.
    ''' </summary>
    Private Sub frm_122_Syosi_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.chkMarc = 2
        ElseIf rad_Syosi.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.chkMarc = 1
        End If

    End Sub
    ''' <summary>
    ''' Returns a substring counted in Shift_JIS bytes, with Start 1-based; a Length of 0 means to
    ''' the end. An empty input returns "".
    ''' </summary>
    Function MidB(ByVal str As String, ByVal Start As Integer,
                     Optional ByVal Length As Integer = 0) As String

        Dim b() As Byte, rest As Integer
        Dim System_Encoding_SHIFT_JIS As Encoding,
            s As String
        If str = "" Then Return ""

        ' rest is the number of bytes from Start to the end; for example, "abcあ" is 5 bytes, so
        ' Start 2 gives rest 4.
        rest = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(str) -
        Start + 1
        ' A Length of 0, or one that runs past the end, is cut down to the bytes that remain.
        If Length = 0 Or Length > rest Then Length = rest

        System_Encoding_SHIFT_JIS = Encoding.GetEncoding("Shift-JIS")
        'バイト配列に格納してから文字列を返す
        ReDim b(Length - 1)
        Array.Copy(System_Encoding_SHIFT_JIS.GetBytes(str),
          Start - 1, b, 0, Length)
        s = System_Encoding_SHIFT_JIS.GetString(b)
        'Shift JISに変換した時、半角文字になるかどうかで分岐する
        rest = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(s) -
        Start + 1
        ' A trailing NUL character in the decoded text is removed.
        If Asc(Strings.Right(s, 1)) = 0 Then
            Return s.Substring(0, s.Length - 1)
        Else
            ' rest is recomputed from the decoded text. The last character is dropped when that
            ' text's byte count equals Start plus Length; for example, with Start 1 and Length 3,
            ' a 4-byte result loses its last character.
            If Length = rest - 1 Then
                Return s.Substring(0, s.Length - 1)
            Else
                Return s
            End If
        End If

    End Function
    Private Sub but_CD_Click(sender As System.Object, e As System.EventArgs) Handles but_CD.Click
        Dim FRM As New frm_BarCode
        ' The owner name is set before the modal show, so the barcode form can read it while it is
        ' open.
        FRM.OwnerFormName = Me.Name
        FRM.ShowDialog()
    End Sub


    ''' <summary>
    ''' This handles rad_NAC's CheckedChanged, which fires on both checking and unchecking, so
    ''' switching away from rad_NAC also runs rad_click.
    ''' </summary>
    Private Sub rad_NIPPAN_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rad_NAC.CheckedChanged
        rad_click()

    End Sub
End Class
