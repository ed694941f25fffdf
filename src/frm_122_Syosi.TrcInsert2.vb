Imports System.IO
Imports System.IO.Path
Imports System.Data.OleDb
Imports System.Text
Imports VBReport7.Document
Imports VBReport7.Services
Imports VBReport7.Xls.Report
Imports System.Data.SqlClient
Imports System.ComponentModel 'CancelEventArgsが必要
Imports QsJbaLibCs

Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Imports a TRC download file into the Trcd table of BOOKDATA\TrcDB.mdb, one row per record.
    ''' It asks for a file and copies it to Temp.mrc, converting it to code page 932 if needed. It
    ''' checks the first line's marker, loads the tag-to-column map and empties Trcd. It then reads
    ''' the file line by line: header lines open a new row, and each data line is converted and
    ''' written into the mapped column of that row. Finally it refreshes the grid and reports the
    ''' outcome.
    ''' </summary>
    Private Sub TRC_INSERT2()

        Dim cnn As System.Data.OleDb.OleDbConnection
        Dim cm As OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim strSQL As String = ""
        Dim strSelect As String

        Dim ofDialog As New OpenFileDialog()
        Dim strfilename As String
        Dim filNumb As Long
        Dim i As Long
        Dim ix As Long
        Dim x As Long
        Dim FldItem As Object
        Dim FldInsDat As Object
        Dim Wdat As String
        Dim clsName As String

        Dim ST_Moji_Code As Integer

        ' The first filter entry is .dat files and the second is all files; FilterIndex is
        ' one-based, so index 2 below preselects "all files".
        ofDialog.Filter = _
            "datファイル(*.dat)|*.dat|すべてのファイル(*.*)|*.*"

        ofDialog.FilterIndex = 2
        'タイトルを設定する
        ofDialog.Title = "TRCDダウンロードデータを指定してください。"
        'ダイアログを表示する
        ofDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        ' Cancelling the dialog leaves before any counter, file or table is touched.
        If ofDialog.ShowDialog() <> DialogResult.OK Then Exit Sub

        ' TTYPE and Tag_Count are read later in this method; the other form-level counters and log
        ' strings are only reset here, so each run starts from zero.
        TTYPE = 0
        Tag_Count = 0
        intUpdateCount = 0
        No_Flg = 0
        UPP_CNT = 0
        TourokuNocount = 0
        ERR_Flg = 0
        Log_Messsage = ""
        Log_Messsage1 = ""
        Log_wMesssage = ""
        Log_wMesssage1 = ""

        Try

            If Len(ofDialog.FileName) > 0 Then
                ' Dir returns the bare file name when a normal file exists at that path; the
                ' import below runs only when this is non-empty.
                strfilename = Dir(ofDialog.FileName, FileAttribute.Normal)
                Me.Refresh()

                StatusBar1.Text = "[ " & ofDialog.FileName & " ] を読み込みを準備中..."

                StatusBar1.Refresh()

                Dim mrcDataName As String
                ' All later reading uses this fixed working copy, so the user's file is never
                ' opened or rewritten. Each run overwrites the copy left by the previous one.
                mrcDataName = Application.StartupPath + "\BOOKDATA\" + "Temp.mrc"
                ' File.Delete does nothing when the file is absent, so a first run does not fail
                ' here.
                System.IO.File.Delete(mrcDataName)
                System.IO.File.Copy(ofDialog.FileName, mrcDataName, True)

                ' For the UTF-8 option, the copy is read as text and written back in code page 932
                ' (Shift_JIS). The line reads below then see the same byte layout as for the other
                ' options.
                If rad_TRCUTF8.Checked Then
                    Dim docTrcUtf8 = System.IO.File.ReadAllText(mrcDataName)
                    Dim swStream = New System.IO.StreamWriter(mrcDataName, False, System.Text.Encoding.GetEncoding(932))
                    swStream.Write(docTrcUtf8)
                    swStream.Close()
                End If

                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor


                ' The same file number is reused for the second open below, after the first open
                ' is closed.
                filNumb = FreeFile()
                FileOpen(filNumb, mrcDataName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Dim linedata As String
                Dim code As String
                Dim st_code As String

                ' Only the first line is read here, to find the file flavour. The file is then
                ' closed and reopened, so this line is read again by the main loop and handled
                ' there as a header.
                linedata = LineInput(filNumb)
                st_code = Mid(linedata, 1, 2)

                ST_Moji_Code = 0
                ' The two-character marker decides how a data value is cut out later: markers "##"
                ' (2) and "**" (3) take the value from column 10, while "HD" (0) and "HT" (1) take
                ' it from column 12 and drop the last character.
                Select Case st_code
                    Case Is = "HD"
                        ST_Moji_Code = 0
                    Case Is = "HT"
                        ST_Moji_Code = 1
                    Case Is = "##"
                        ST_Moji_Code = 2
                    Case Is = "**"
                        ST_Moji_Code = 3
                    Case Else
                        ' Any other first marker rejects the file. The working file is closed and
                        ' the cursor restored, because this exit skips the outer Catch.
                        MsgBox("ＴＲＣのファイル形式ではありません。", MsgBoxStyle.Critical, "TRC取り込みエラー")
                        FileClose(filNumb)
                        Me.Cursor = System.Windows.Forms.Cursors.Arrow
                        Exit Sub
                End Select
                FileClose(filNumb)

                ' Reached only when Dir found the chosen file; otherwise nothing is read or
                ' cleared and only the grid refresh and finish message below run.
                If Len(strfilename) > 0 Then

                    cnn = New System.Data.OleDb.OleDbConnection
                    cm = New OleDbCommand
                    ' The mapping table lists, in SeqNo order, each target column name, its column
                    ' number, its type ("ﾃｷｽﾄ型", "数値型1" or "数値型2"), the file tags feeding it and a
                    ' width flag. These rows fill TRCD_DAT from index 0.
                    strSelect = "SELECT * FROM Ｔ＿ＴＲＣＤ取込ﾕｰﾃｨﾘﾃｨ Order by SeqNo"
                    Try
                        With cnn
                            .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                & "TrcDB.mdb"
                        End With
                        With cm
                            .Connection = cnn
                            .CommandText = strSelect
                        End With
                        cnn.Open()
                        dr = cm.ExecuteReader()
                        ' An empty mapping table leaves TRCD_DAT unfilled, so no data line finds a
                        ' tag later; rows are still inserted but no field is updated.
                        If Not dr.HasRows Then
                        Else
                            While dr.Read()
                                ' i is a Long and starts at 0, so entries fill TRCD_DAT(0), (1),
                                ' and so on. i is reused below as the search index once this load
                                ' ends.
                                With TRCD_DAT(i)
                                    .TRCD_Name = dr("台帳フィールド名")
                                    .TRCD_No = dr("台帳フィールドNo")
                                    .TRCD_Type = dr("台帳フィールドタイプ")
                                    .TRCD_Tag = dr("タグ")
                                    .TRCD_Item = dr("全角半角フラグ")
                                End With
                                i += 1
                            End While
                        End If
                    Catch ex As Exception
                        ' Any failure while loading the map closes the connection and rethrows to
                        ' the outer Catch, which shows the abnormal-end message.
                        cnn.Close()
                        Throw
                    Finally
                        cnn.Close()
                    End Try

                    Try

                        With cnn
                            .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                & "TrcDB.mdb"
                        End With
                        ' Trcd is emptied before reading, so the IDs inserted below (1, 2, 3...)
                        ' start fresh and each UPDATE's WHERE ID hits only this run's rows.
                        strSQL = "DELETE * FROM TRCD"

                        With cm
                            .Connection = cnn
                            .CommandText = strSQL
                        End With
                        cnn.Open()
                        dr = cm.ExecuteReader()

                    Catch ex As Exception
                        cnn.Close()
                        Throw
                    Finally
                        cnn.Close()
                    End Try

                    ' Per-record accumulators for fields that may span several lines (titles,
                    ' kana, series, authors, subjects, learning subjects, audience). Each new line
                    ' is appended to the stored value and the whole text is written again, so the
                    ' column always holds everything gathered so far for the record.
                    Dim FldVal901 As String = ""
                    Dim FldVal902 As String = ""
                    Dim FldVal903 As String = ""
                    Dim FldVal904 As String = ""
                    Dim FldVal905 As String = ""
                    Dim FldVal906 As String = ""
                    Dim FldVal907 As String = ""
                    Dim FldVal453 As String = ""
                    Dim FldVal454 As String = ""


                    StatusBar1.Text = "[ " & mrcDataName & " ] を読み込み中..."
                    StatusBar1.Refresh()

                    ' The working file is reopened from the start, so the first line goes through
                    ' the loop like any other.
                    FileOpen(filNumb, mrcDataName, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                    Dim Rec_Count As Long = 0
                    Dim ssName As String
                    Dim ssValue As String
                    ' Each pass handles one line: a header line opens a new Trcd row, and a data
                    ' line updates that row.
                    While Not EOF(filNumb)
                        ssName = ""
                        ssValue = ""
                        linedata = ""
                        linedata = LineInput(filNumb)
                        ' Leading and trailing blanks are trimmed, so the 6-character tag code is
                        ' always at the start of the line.
                        linedata = Trim(linedata)

                        If ST_Moji_Code = 2 Then
                            code = Strings.Left(linedata, 6)
                        Else
                            code = Strings.Left(linedata, 6)
                        End If
                        If code = "641A00" Or code = "121C00" Then
                            MessageBox.Show(code & "しました。", _
                                                "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If


                        ' A blank line gives an empty code and skips straight to the end of the
                        ' loop body.
                        If code = "" Then  'か空行ならスキップ

                            GoTo FSTR1CONT
                        End If

                        ' A line starting with none of the four markers is a data line. Lines
                        ' starting with a marker go to the header branch below.
                        If Mid(linedata, 1, 2) <> "HD" And Mid(linedata, 1, 2) <> "HT" And Mid(linedata, 1, 2) <> "##" And Mid(linedata, 1, 2) <> "**" Then
                            ' TTYPE above 1 means at least one "**ML" header has been seen (see
                            ' the header branch). While in that state, these tags fill fixed-width
                            ' holding fields from column 10, e.g. 907A00 takes characters 10 to
                            ' 30.
                            If TTYPE > 1 Then
                                If code = "907A00" Then
                                    Text_WK_F8 = Trim(Mid(linedata, 10, 21))
                                ElseIf code = "908A00" Then
                                    Text_WK_F1 = Trim(Mid(linedata, 10, 10))
                                ElseIf code = "909A00" Then
                                    Text_WK_F2 = Trim(Mid(linedata, 10, 20))
                                ElseIf code = "910A00" Then
                                    Text_WK_F3 = Trim(Mid(linedata, 10, 20))
                                ElseIf code = "911A00" Then
                                    Text_WK_F4 = Trim(Mid(linedata, 10, 20))
                                ElseIf code = "912A00" Then
                                    Text_WK_F5 = Trim(Mid(linedata, 10, 7))
                                ElseIf code = "913A00" Then
                                    Text_WK_F6 = Trim(Mid(linedata, 10, 7))
                                ElseIf code = "920A00" Then
                                    Text_WK_F30 = Trim(Mid(linedata, 10, 20))
                                End If
                            End If
                            If Mid(linedata, 1, 2) = "**" Then
                                If Mid(linedata, 4, 2) <> "ML" Then
                                    TTYPE = 3
                                    FldVal901 = ""
                                    FldVal902 = ""
                                    FldVal903 = ""
                                    FldVal904 = ""
                                    FldVal905 = ""
                                    FldVal906 = ""
                                    FldVal907 = ""
                                End If
                            End If
                            If Tag_Count > 1 Then 'サブフィールドは判定に使わない
                                GoTo FSTR1CONT
                            End If

                            ' TNo is a form-level value set to 0 here; nothing else in this method
                            ' reads it.
                            TNo = 0

                            ' For "HD"/"HT" files, the value starts at column 12 and its last
                            ' character is dropped. For a 20-character line this keeps characters
                            ' 12 to 19. Math.Max stops a line of 11 characters or fewer from
                            ' asking Left for a negative length.
                            If ST_Moji_Code = 2 Or ST_Moji_Code = 3 Then
                                ssValue = Mid(linedata, 10)
                            Else

                                ssValue = Mid(linedata, 12)
                                ssValue = Trim(Strings.Left(ssValue, Math.Max(Len(ssValue) - 1, 0)))  '"￥"の削除
                            End If
                            ' Both holders restart as DBNull for each line, so a field this line
                            ' does not set stays empty rather than carrying the previous line's
                            ' value.
                            FldItem = System.DBNull.Value
                            FldInsDat = System.DBNull.Value
                            ssName = ""
                            ix = 0
                            ' Linear search over the loaded map for the entry whose tag list
                            ' contains this line's code. On a match, GoTo leaves both loops with i
                            ' and x still pointing at the match.
                            For i = 0 To dNMax - 1
                                x = 1
                                ' A tag list holds 6-character codes, each followed by one
                                ' separator character, so codes start at positions 1, 8, 15... For
                                ' a 13-character list the loop checks x = 1 and x = 8.
                                While x < Len(TRCD_DAT(i).TRCD_Tag)
                                    If Mid(TRCD_DAT(i).TRCD_Tag, x, 6) = code Then
                                        ix = i
                                        GoTo establish1
                                    End If
                                    x = x + 7
                                End While
                            Next
establish1:

                            ' A match left the loop early, so i is still below dNMax. With no
                            ' match the For loop ran out and i equals dNMax. This test is the "tag
                            ' found" check.
                            If i < dNMax Then
                                StatusBar1.Text = "[ " & Rec_Count & " ] 件目  [ " & TRCD_DAT(ix).TRCD_Name & " ] 処理中 ..."
                                StatusBar1.Refresh()
                                ' ssName is the matched code itself; the 出版社 case uses it to tell
                                ' the 271B01 subfield apart.
                                ssName = Mid(TRCD_DAT(ix).TRCD_Tag, x, 6)
                                Select Case TRCD_DAT(ix).TRCD_Name
                                    Case "著者名"
                                        FldInsDat = FldVal905 & "　" & ChrChng(ChrChng(ChrChng(ChrChng(ChrChng(ChrChng(ssValue, "〕", ""), "〔", ""), "／", " "), "∥", " "), "/", " "), "?", " ")
                                        FldVal905 = Trim(FldInsDat)
                                    Case "著者名ｶﾅ"
                                        ' Kana readings drop ／ and turn "，" and "/" into spaces.
                                        ' They are appended with a half-width space and the whole
                                        ' is converted to narrow characters. The plain-kana label
                                        ' below runs the same code, because the entry is renamed
                                        ' to it after its first write.
                                        FldInsDat = FldVal906 & " " & ChrChng(ChrChng(ChrChng(ssValue, "／", ""), "，", " "), "/", " ")
                                        FldVal906 = Trim(StrConv(FldInsDat, vbNarrow))
                                    Case "著者名ふりがな"
                                        FldInsDat = FldVal906 & " " & ChrChng(ChrChng(ChrChng(ssValue, "／", ""), "，", " "), "/", " ")
                                        FldVal906 = Trim(StrConv(FldInsDat, vbNarrow))
                                    Case "書名ｶﾅ"
                                        ' Title readings drop ／ and turn / into a space, then are
                                        ' appended and narrowed the same way as author readings.
                                        FldInsDat = FldVal902 & " " & ChrChng(ChrChng(ssValue, "／", ""), "/", " ")
                                        FldVal902 = Trim(StrConv(FldInsDat, vbNarrow))
                                    Case "書名ふりがな"
                                        FldInsDat = FldVal902 & " " & ChrChng(ChrChng(ssValue, "／", ""), "/", " ")
                                        FldVal902 = Trim(StrConv(FldInsDat, vbNarrow))
                                    Case "叢書名等ｶﾅ"
                                        FldInsDat = FldVal904 & " " & ChrChng(ChrChng(ssValue, "／", ""), "/", " ")
                                        FldVal904 = Trim(StrConv(FldInsDat, vbNarrow))
                                    Case "叢書名等かな"
                                        FldInsDat = FldVal904 & " " & ChrChng(ChrChng(ssValue, "／", ""), "/", " ")
                                        FldVal904 = Trim(StrConv(FldInsDat, vbNarrow))

                                    Case "叢書名等"
                                        ' Series names are joined with a full-width space and not
                                        ' converted, unlike their kana readings.
                                        FldInsDat = FldVal903 & "　" & ssValue
                                        FldVal903 = Trim(FldInsDat)
                                    Case "出版社"
                                        ' The 271B01 subfield is wrapped in parentheses; other
                                        ' publisher tags are stored as read.
                                        If ssName = "271B01" Then
                                            FldInsDat = "(" & ssValue & ")"
                                        Else
                                            FldInsDat = ssValue
                                        End If
                                    Case "価格"
                                        ' The currency sign to strip depends on which option is
                                        ' chosen: the full-width ￥ for rad_TRC and a backslash
                                        ' otherwise. For example "￥１２００" becomes "1200".
                                        If rad_TRC.Checked = True Then
                                            FldInsDat = StrConv(ChrChng(ssValue, "￥", ""), vbNarrow)
                                        Else
                                            FldInsDat = StrConv(ChrChng(ssValue, "\", ""), vbNarrow)
                                        End If
                                        If IsNumeric(Mid(linedata, 10, 20)) = False Then
                                            FldInsDat = ""
                                        End If
                                        ' A price that is not numeric after stripping is stored as
                                        ' an empty string, not as a partial value.
                                        If IsNumeric(FldInsDat) = False Then
                                            FldInsDat = ""
                                        End If
                                    Case "分類記号"
                                        ' Only the 677D00 tag is used for the class number; other
                                        ' tags mapped here leave FldInsDat as DBNull.
                                        If Strings.Left(linedata, 6) = "677D00" Then
                                            If IsDBNull(ssValue) = True Then
                                                FldInsDat = ""
                                                Wdat = ""
                                            Else
                                                If Len(StrConv(ssValue, vbNarrow)) < 2 Then
                                                    FldInsDat = StrConv(ssValue, vbNarrow)
                                                Else
                                                    ' Narrowed class numbers are cut to 8 characters,
                                                    ' e.g. "１２３．４５６７８９" becomes "123.456789" and then
                                                    ' "123.4567".
                                                    FldInsDat = Strings.Left(StrConv(ssValue, vbNarrow), 8)
                                                End If
                                            End If
                                        End If
                                    Case "頁数"
                                        ' Page counts keep their text and lose only the 〔 〕
                                        ' brackets.
                                        FldInsDat = ChrChng(ssValue, "〔", "")
                                        FldInsDat = ChrChng(FldInsDat, "〕", "")
                                    Case "件名"
                                        ' For 669E00 the narrowed value is a key into Ｔ＿ジャンル; the
                                        ' text from that row's columns "11" to "14" is appended to
                                        ' the subject accumulator instead of the raw code.
                                        If Strings.Left(linedata, 6) = "669E00" Then

                                            ssValue = Trim(StrConv(ssValue, vbNarrow))
                                            clsName = ""
                                            strSelect = "SELECT * FROM Ｔ＿ジャンル Where PK=?"
                                            Try
                                                With cnn
                                                    .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                                        & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                                        & "TrcDB.mdb"
                                                End With
                                                With cm
                                                    .Connection = cnn
                                                    .CommandText = strSelect
                                                End With
                                                cm.Parameters.Clear()
                                                ' The key goes in as an OleDb positional parameter.
                                                ' The Parameters collection is cleared first,
                                                ' because the same command object carries parameters
                                                ' between uses.
                                                cm.Parameters.AddWithValue("?", ssValue)
                                                cnn.Open()
                                                dr = cm.ExecuteReader()

                                                If Not dr.HasRows Then
                                                Else
                                                    dr.Read()
                                                    ' The four columns are joined with two spaces and
                                                    ' trimmed, so empty trailing columns add nothing at
                                                    ' the ends, e.g. "a","b","","" gives "a  b".
                                                    clsName = dr("11") & "  " & dr("12") & "  " & dr("13") & "  " & dr("14")
                                                    clsName = Trim(clsName)
                                                End If
                                            Catch ex As Exception
                                                If Not dr Is Nothing Then dr.Close()
                                                cnn.Close()
                                            Finally
                                                If Not dr Is Nothing Then dr.Close()
                                                cnn.Close()
                                            End Try
                                            ' If the lookup finds no row or fails (the Catch only
                                            ' closes), clsName stays "" and nothing but a
                                            ' separator is appended, which the Trim then removes.
                                            FldVal907 = FldVal907 & "　" & Trim(clsName)
                                            FldVal907 = Trim(FldVal907)
                                        Else
                                            ' Other subject tags turn "－" into a space and drop
                                            ' both kinds of slash before being appended with a
                                            ' full-width space.
                                            FldInsDat = FldVal907 & "　" & Trim(ChrChng(ChrChng(ChrChng(ssValue, "－", " "), "／", ""), "/", ""))
                                            FldVal907 = Trim(FldInsDat)
                                        End If
                                        ' Both subject paths store the whole accumulated subject
                                        ' text, so each update rewrites the column with every
                                        ' subject seen so far in the record.
                                        FldInsDat = FldVal907
                                    Case "判型"
                                        ' Size values drop the full-width "ｐ" and are narrowed.
                                        FldInsDat = StrConv(ChrChng(ssValue, "ｐ", ""), vbNarrow)
                                    Case "ISBN"
                                        ' An ISBN is kept only if its narrowed, trimmed form is
                                        ' under 18 characters; longer values leave FldInsDat as
                                        ' DBNull.
                                        If Len(StrConv(Trim(ssValue), vbNarrow)) < 18 Then
                                            FldInsDat = StrConv(Trim(ssValue), vbNarrow)
                                        End If
                                    Case "TRCMARCNO"
                                        FldInsDat = ssValue
                                        ' The narrowed MARC number is also kept in the form-level
                                        ' field Text_WK_F7.
                                        Text_WK_F7 = StrConv(ssValue, vbNarrow)
                                    Case "図書記号"

                                    Case "書名"
                                        FldInsDat = FldVal901 & "　" & Trim(ChrChng(ChrChng(ssValue, "'", "’"), "?", "-"))
                                        FldInsDat = FldVal901 & "　" & ssValue
                                        FldVal901 = Trim(FldInsDat)
                                    Case "内容紹介"
                                        FldInsDat = FldInsDat & "　" & ssValue
                                        FldInsDat = Trim(FldInsDat)
                                    Case "付記事項"
                                        If code = "391A00" Then
                                            FldInsDat = FldInsDat & "　" & Trim(ChrChng(ChrChng(ssValue, "'", "’"), "?", "-"))
                                            FldInsDat = Trim(FldInsDat)
                                        Else
                                            FldInsDat = ssValue
                                        End If
                                    Case "注記"
                                        ' Note text goes to the holding field; the shared 注記
                                        ' update after this Select writes it out.
                                        Text_WK_F20 = ssValue
                                    Case "巻冊記号"
                                        FldInsDat = StrConv(ssValue, vbNarrow)
                                    Case "版年"
                                        ' A bracketed year is reduced to the four characters after
                                        ' "〔". If the fourth of them is "‐" (a partly known year
                                        ' such as "〔nnn‐〕"), the value is blanked.
                                        If Mid(ssValue, 1, 1) = "〔" Then
                                            ssValue = Mid(ssValue, 2, 4)
                                            If Mid(ssValue, 4, 1) = "‐" Then
                                                ssValue = ""
                                            End If
                                        End If
                                        ' Only the first four narrowed characters are kept.
                                        FldInsDat = StrConv(ssValue, vbNarrow)
                                        FldInsDat = Mid(FldInsDat, 1, 4)
                                    Case "別置記号"
                                        If IsDBNull(ssValue) = False Then
                                            ' The shelving mark is not written through the mapped
                                            ' column but through Text_WK_F1 and its own update
                                            ' below.
                                            Text_WK_F1 = StrConv(ssValue, vbNarrow)
                                        Else
                                            Text_WK_F1 = ""
                                        End If
                                    Case "学習件名"
                                        ' Learning subjects and audience use the same slash
                                        ' handling and half-width joining as the kana fields, with
                                        ' their own accumulators.
                                        FldInsDat = FldVal453 & " " & ChrChng(ChrChng(ssValue, "／", ""), "/", " ")
                                        FldVal453 = Trim(StrConv(FldInsDat, vbNarrow))
                                    Case "利用対象"
                                        FldInsDat = FldVal454 & " " & ChrChng(ChrChng(ssValue, "／", ""), "/", " ")
                                        FldVal454 = Trim(StrConv(FldInsDat, vbNarrow))
                                    Case Else
                                        FldInsDat = ssValue
                                End Select
                            End If
                            ' The column type from the map decides the final form. Text columns
                            ' turn DBNull into "", numeric type 1 keeps the leading number, and
                            ' numeric type 2 keeps a year or NULL.
                            Select Case TRCD_DAT(ix).TRCD_Type
                                Case "ﾃｷｽﾄ型"
                                    If IsDBNull(FldInsDat) = True Then
                                        FldInsDat = ""
                                    End If
                                    ' Width flag 2 converts the text to narrow characters; flags 0
                                    ' and 1 keep it unchanged.
                                    Select Case TRCD_DAT(ix).TRCD_Item
                                        Case 0
                                            FldInsDat = FldInsDat
                                        Case 1
                                            FldInsDat = FldInsDat
                                        Case 2
                                            FldInsDat = StrConv(FldInsDat, vbNarrow)
                                    End Select
                                Case "数値型1"
                                    ' Val reads only the leading number, e.g. "１２０ｐ" narrows to
                                    ' "120p" and gives 120; text with no leading digits gives 0.
                                    FldInsDat = Val(StrConv(FldInsDat, vbNarrow))
                                Case "数値型2"
                                    ' The value drops "ｃ" and the brackets, then its first four
                                    ' narrowed characters are tested as year/01/01. A valid one
                                    ' becomes the year as a number, e.g. "〔nnnn〕" gives nnnn;
                                    ' anything else becomes DBNull.
                                    linedata = FldInsDat
                                    linedata = FldInsDat.replace("ｃ", "")
                                    linedata = ChrChng(ChrChng(linedata, "〔", ""), "〕", "")
                                    年_WK = StrConv(Mid(Trim(linedata), 1, 4), vbNarrow)
                                    If IsDate(年_WK & "/01/01") Then
                                        FldInsDat = Year(DateValue(年_WK & "/01/01"))
                                    Else
                                        FldInsDat = System.DBNull.Value
                                    End If
                            End Select
                            ' FldItem was reset to DBNull for this line, so it takes this line's
                            ' value directly.
                            If Len(NZC(FldItem, "")) = 0 Then
                                FldItem = FldInsDat
                            Else

                                FldItem = FldItem & Wdat & FldInsDat
                            End If
                            Try
                                With cnn
                                    .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                        & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                        & "TrcDB.mdb"
                                End With
                                ' Kana labels and 版年 in the map are renamed to the column names
                                ' used in Trcd. The rename is stored back into TRCD_DAT, so it
                                ' also applies to later lines and records.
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
                                ' Parameters are cleared before every update. A numeric update
                                ' adds none, and a text update adds exactly one, matching its
                                ' single "?".
                                cm.Parameters.Clear()
                                ' "数値型*" matches both numeric types. Their value is written into
                                ' the SQL text, and DBNull becomes the keyword NULL, e.g. "UPDATE
                                ' Trcd SET 出版年=NULL WHERE ID = 3".
                                If TRCD_DAT(ix).TRCD_Type Like "数値型*" Then
                                    strSQL = "UPDATE Trcd SET " & TRCD_DAT(ix).TRCD_Name & "=" _
                                             & If(IsDBNull(FldItem), "NULL", Trim(FldItem)) & " "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count

                                Else
                                    If IsNull(FldItem) Then

                                    Else
                                        ' Text values go in as a parameter, so quotes in titles
                                        ' need no escaping. The column name and ID are still
                                        ' concatenated into the statement.
                                        strSQL = "UPDATE Trcd SET " & TRCD_DAT(ix).TRCD_Name & "=? "
                                        strSQL = strSQL & "WHERE ID = " & Rec_Count
                                        cm.Parameters.AddWithValue("?", Trim(FldItem))
                                    End If
                                End If

                                With cm
                                    .Connection = cnn
                                    .CommandText = strSQL
                                End With
                                cnn.Open()
                                ' The update runs only when the tag was found in the map and a
                                ' statement was built. strSQL is reset to "" at the end of every
                                ' line, so a line that built none runs nothing.
                                If i < dNMax And strSQL <> "" Then cm.ExecuteNonQuery()
                            Catch ex As Exception
                                cnn.Close()
                                ' A failed field update shows the exception and processing goes on
                                ' with the next step, so one bad value does not stop the import.
                                MessageBox.Show(ex.ToString)
                            Finally
                                cnn.Close()
                            End Try
                            ' Some tags also feed the note, subtitle and subtitle-kana holding
                            ' fields, with ' turned into ’ and ? into -. 342A00 replaces the note,
                            ' while the others append with a full-width space.
                            If code = "342A00" Then
                                Text_WK_F20 = Trim(ChrChng(ChrChng(ssValue, "'", "’"), "?", "-"))
                            ElseIf code = "377L00" Then
                                Text_WK_F20 = Text_WK_F20 & "　" & Trim(ChrChng(ChrChng(ssValue, "'", "’"), "?", "-"))
                            ElseIf code = "275E00" Then
                                Text_WK_F20 = Text_WK_F20 & "　" & Trim(ChrChng(ChrChng(ssValue, "'", "’"), "?", "-"))
                            ElseIf code = "251B00" Then
                                Text_WK_F31 = Text_WK_F31 & "　" & Trim(ChrChng(ChrChng(ssValue, "'", "’"), "?", "-"))
                            ElseIf code = "451A00" Then
                                Text_WK_F32 = Text_WK_F32 & "　" & Trim(ChrChng(ChrChng(ssValue, "'", "’"), "?", "-"))
                                ' Subtitle kana gets the same slash, comma and narrow handling as
                                ' the other kana fields.
                                Text_WK_F32 = ChrChng(ChrChng(ChrChng(Text_WK_F32, "／", ""), "，", " "), "/", " ")
                                Text_WK_F32 = Trim(StrConv(Text_WK_F32, vbNarrow))
                            End If
                            Text_WK_F20 = Trim(Text_WK_F20)
                            ' A fixed series of updates follows. Each writes one holding field
                            ' into its own Trcd column for the current ID, and each runs only when
                            ' IsNull reports the field as set. Failures are only closed, not
                            ' reported.
                            If IsNull(Text_WK_F30) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Text_WK_F30 comes from the 920A00 tag read in the TTYPE
                                    ' above 1 state.
                                    strSQL = "UPDATE Trcd SET 備考=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F30))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F31) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Subtitle from the 251B00 tag.
                                    strSQL = "UPDATE Trcd SET 副書名=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F31))

                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F32) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Subtitle kana from the 451A00 tag.
                                    strSQL = "UPDATE Trcd SET 副書名かな=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F32))

                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F8) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Text_WK_F8 comes from 907A00 (characters 10 to 30).
                                    strSQL = "UPDATE Trcd SET 登録番号=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F8))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F1) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Text_WK_F1 is set both by the 908A00 tag and by the 別置記号
                                    ' mapping.
                                    strSQL = "UPDATE Trcd SET 別置記号=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F1))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F2) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Text_WK_F2 comes from the 909A00 tag.
                                    strSQL = "UPDATE Trcd SET 分類記号=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F2))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F3) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Text_WK_F3 comes from the 910A00 tag.
                                    strSQL = "UPDATE Trcd SET 図書記号=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F3))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F4) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Text_WK_F4 comes from the 911A00 tag.
                                    strSQL = "UPDATE Trcd SET 巻冊記号=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F4))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F5) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Text_WK_F5 comes from the 912A00 tag (seven characters from
                                    ' column 10).
                                    strSQL = "UPDATE Trcd SET 出版年=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F5))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F6) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Text_WK_F6 comes from the 913A00 tag (seven characters from
                                    ' column 10).
                                    strSQL = "UPDATE Trcd SET 価格=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F6))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            If IsNull(Text_WK_F20) = False Then
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' The note collected from the 注記 mapping and the
                                    ' 342A00/377L00/275E00 tags.
                                    strSQL = "UPDATE Trcd SET 注記=? "
                                    strSQL = strSQL & "WHERE ID = " & Rec_Count
                                    cm.CommandText = strSQL
                                    cm.Parameters.Clear()
                                    cm.Parameters.AddWithValue("?", Trim(Text_WK_F20))
                                    cnn.Open()

                                    cm.ExecuteNonQuery()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                            ' The holding fields are cleared after every data line, so each of the
                            ' updates above writes only what the current line set.
                            Text_WK_F1 = ""
                            Text_WK_F2 = ""
                            Text_WK_F3 = ""
                            Text_WK_F4 = ""
                            Text_WK_F5 = ""
                            Text_WK_F6 = ""
                            Text_WK_F8 = ""
                            Text_WK_F16 = ""
                            Text_WK_F20 = ""
                            Text_WK_F30 = ""
                            Text_WK_F31 = ""
                            Text_WK_F32 = ""
                        Else

                            ' Header handling: a "**" line with "ML" in columns 4 to 5 moves TTYPE
                            ' to 2, or one higher if already 2 or more. Any other "**" line sets
                            ' TTYPE to 1. "HD", "HT" and "##" lines leave TTYPE as it is.
                            If Mid(linedata, 1, 2) = "**" Then
                                If Mid(linedata, 4, 2) = "ML" Then
                                    If TTYPE > 1 Then
                                        TTYPE = TTYPE + 1
                                    Else
                                        TTYPE = 2
                                    End If
                                Else
                                    TTYPE = 1
                                End If
                            End If
                            ' Any header line restarts these per-record accumulators, so
                            ' multi-line fields never join across records.
                            FldVal901 = ""
                            FldVal902 = ""
                            FldVal903 = ""
                            FldVal904 = ""
                            FldVal905 = ""
                            FldVal906 = ""
                            FldVal907 = ""
                            ' A new Trcd row is opened only while TTYPE is below 2. A "**ML"
                            ' header therefore adds no row, and the lines after it keep updating
                            ' the current ID.
                            If TTYPE < 2 Then
                                Rec_Count = Rec_Count + 1
                                Try
                                    With cnn
                                        .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" _
                                                            & System.Windows.Forms.Application.StartupPath & "\BOOKDATA\" _
                                                            & "TrcDB.mdb"
                                    End With
                                    ' Rec_Count is the row key: the third record opened gets ID 3,
                                    ' and every data-line update up to the next new row uses WHERE
                                    ' ID = 3.
                                    strSQL = "INSERT INTO TRCD (ID) VALUES(" & Rec_Count & ")"

                                    With cm
                                        .Connection = cnn
                                        .CommandText = strSQL
                                    End With
                                    cm.Parameters.Clear()
                                    cnn.Open()
                                    dr = cm.ExecuteReader()
                                Catch ex As Exception
                                    cnn.Close()
                                Finally
                                    cnn.Close()
                                End Try
                            End If
                        End If
FSTR1CONT:
                        ' strSQL is cleared after every line, so the guarded update for the next
                        ' line never reruns a leftover statement.
                        strSQL = ""
                    End While

                    ' The working file is closed only after every line has been read; an exception
                    ' inside the loop closes it in the outer Catch instead.
                    FileClose(filNumb)

                End If

            End If

            ' The grid is rebuilt after a completed import. CreateDG_MeiboList2 is called only
            ' when tblDate has no rows.
            CreateDG_MeiboList()
            If tblDate.Rows.Count = 0 Then
                Call CreateDG_MeiboList2()
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
            StatusBar1.Text = ""
            StatusBar1.Refresh()
            MessageBox.Show("TRCDデータ取込みを終了しました。", _
                            "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' Errors rethrown from the map load or the delete, and any file error, end here. The
            ' status bar is cleared, the file closed and the cursor restored before the warning.
            StatusBar1.Text = ""
            StatusBar1.Refresh()
            FileClose(filNumb)
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
            MessageBox.Show("TRCDデータ取込み異常終了しました。", "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

End Class
