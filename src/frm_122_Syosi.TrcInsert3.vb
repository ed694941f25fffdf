' Imports a tagged bibliographic download file into the TRCD table of BOOKDATA\TrcDB.mdb, one book
' record at a time. The chosen file is copied to BOOKDATA\Temp.mrc and re-encoded to code page 932
' when the UTF-8 option is checked. The field-to-tag mapping and the 利用対象 code table are loaded,
' and TRCD is emptied. Data lines are matched to mapping entries by tag prefix, cleaned, and
' collected per field through データのTag文言格納. Header lines advance the TTYPE and Tag_Count state and,
' once Text_WK_F8 is set, flush the collected values through Tagデータの出力 into the shared Text_WK_
' variables before INsert_Book runs; a last flush follows end of file.
Imports System.Text
Imports System.Data.OleDb

Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything runs on the UI thread, with Refresh calls so the status bar text appears while
    ''' the file is read. Much of the state used here, such as TTYPE, Tag_Count, TRCD_DAT,
    ''' MaxTourokuNo and the Text_WK_ variables, is declared outside this method. The counters and
    ''' log strings reset at the start keep a second run from inheriting the first run's counts, but
    ''' the Text_WK_ values themselves are not cleared here.
    ''' </summary>
    Private Sub TRC_INSERT3()
        Dim i As Long
        Dim Pos As Long
        Dim filNumb As Long
        Dim StrMarcNo_Cnt As Integer
        Dim StrBaitai_Cnt As Integer
        Dim StrBunrui_Cnt As Integer
        Dim StrFuki_Cnt As Integer
        Dim StrHankei_Cnt As Integer
        Dim StrKakaku_Cnt As Integer
        Dim StrHannen_Cnt As Integer
        Dim StrPage_Cnt As Integer
        Dim StrSyupan_Cnt As Integer
        Dim StrTosyo_Cnt As Integer
        Dim StrBetu_Cnt As Integer
        Dim StrKansatu_Cnt As Integer
        Dim StrRiyo_Cnt As Integer
        Dim StrKenmei_Cnt As Integer
        Dim StrFkSyomei_Cnt As Integer
        Dim StrFkSyomeiKana_Cnt As Integer
        Dim StrSyomei_Cnt As Integer
        Dim StrSyomeiKana_Cnt As Integer
        Dim StrTyosya_Cnt As Integer
        Dim StrTyosyaKana_Cnt As Integer
        Dim StrSosyo_Cnt As Integer
        Dim StrSosyoKana_Cnt As Integer
        Dim StrNaiyou_Cnt As Integer
        Dim StrCyuki_Cnt As Integer
        Dim StrISBN_Cnt As Integer
        ' Counts 641C00 and 642C00 tags seen while the 学習件名 entries of a record are grouped by
        ' key. While it is still zero, a placeholder page entry is added for the group being
        ' examined.
        Dim TagHit As Integer
        ' Number of consecutive matched lines that went to the same field name. It is shown after
        ' the field name in the status bar and restarts at 0 whenever the field name changes.
        Dim SV_NameCnt As Integer
        Dim OpenFd As New OpenFileDialog()
        ' Input format code taken from the first two characters of the file: 0 for HD, 1 for HT, 2
        ' for ## and 3 for **. Codes 2 and 3 read a data line's value from column 10; codes 0 and
        ' 1 read it from column 12 and drop the last character.
        Dim ST_Moji_Code As Integer
        Dim PATHMEI As String
        Dim strfilename As String
        Dim Line As String
        Dim TstTag As String
        Dim TestStr1 As String
        ' Index into TRCD_DAT of the mapping entry whose tag matched the current line. It stays 0
        ' when nothing matches, but the match test after the search checks the loop index, so an
        ' unmatched line never reaches field handling.
        Dim TagNo As Long
        ' Count of records handed to INsert_Book so far, shown as the record number in the status
        ' bar while lines are read.
        Dim JPTR As Long
        ' Holds the cleaned value of the current line until it is stored. It is an Object so it
        ' can be set to DBNull.Value at the start of each data line and to strings afterwards.
        Dim TstSV As Object = Nothing
        ' Six characters of the matched entry's tag text, taken from where the line's tag prefix
        ' was found in it.
        Dim Sec_Nm As String
        Dim SV_GAKU As String
        ' Position of the matching tag within the entry: 1 in the single-tag case, otherwise the
        ' zero-based index of the matching space-separated piece. Pos is then replaced by the
        ' character position when the prefix is found in the original tag text.
        Dim PosCnt As Long
        ' Record-state counters used by header handling; TTYPE and Tag_Count decide whether
        ' fixed-column fields are read and whether data lines are parsed at all.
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
        ' FilterIndex 2 opens the dialog on the all-files filter, so downloads without a .dat
        ' extension are visible by default.
        OpenFd.Filter = "datファイル(*.dat)|*.dat|すべてのファイル(*.*)|*.*"
        OpenFd.FilterIndex = 2
        OpenFd.Title = "TRCDダウンロードデータを指定してください。"
        OpenFd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        ' Cancel ends the import here, before anything is read or shown.
        If OpenFd.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' ShowDialog has already returned OK, so a name is normally present; this check only
        ' guards the empty case.
        If Len(OpenFd.FileName) > 0 Then
            ' Dir returns just the file name, or an empty string when the file no longer exists;
            ' that result later decides whether the database work and the main pass run at all.
            strfilename = Dir(OpenFd.FileName)
            Me.Refresh()
            ' The status bar is refreshed by hand because the UI thread stays busy until the
            ' import ends, so the text would not otherwise repaint.
            StatusBar1.Text = "[ " & OpenFd.FileName & " ] を読み込みを準備中..."
            StatusBar1.Refresh()
            ' The import works on a copy in BOOKDATA under the program folder, so the user's
            ' chosen file is only read. The previous copy is deleted first, and Copy is also told
            ' to overwrite.
            PATHMEI = Application.StartupPath & "\BOOKDATA\Temp.mrc"
            System.IO.File.Delete(PATHMEI)
            System.IO.File.Copy(OpenFd.FileName, PATHMEI, True)
            ' For UTF-8 downloads the copy is read as text (as UTF-8 unless a byte-order mark says
            ' otherwise) and written back over itself in code page 932 before LineInput reads it
            ' line by line.
            If rad_TRCUTF8.Checked = True Then
                Dim tst1 As String
                tst1 = System.IO.File.ReadAllText(PATHMEI)
                ' Append is False, so the re-encoded text replaces the copy's contents entirely
                ' rather than being added after the original bytes.
                Dim sw As New System.IO.StreamWriter(PATHMEI, False, Encoding.GetEncoding(932))
                sw.Write(tst1)
                sw.Close()
            End If
            ' The wait cursor is set only after the copy succeeds; the early exits below for a bad
            ' format or a failed database step each put the arrow back before leaving.
            Me.Cursor = Cursors.WaitCursor
            ' The same file number is used again when the copy is reopened for the main pass,
            ' so filNumb must not change in between.
            filNumb = FreeFile()
            FileOpen(filNumb, PATHMEI, OpenMode.Input)
            ' Only the first line is read here to identify the format. An unknown prefix closes
            ' the file and aborts before any database work, so TRCD keeps its previous contents.
            Line = LineInput(filNumb)
            Select Case Mid(Line, 1, 2)
                Case "HD"
                    ST_Moji_Code = 0
                Case "HT"
                    ST_Moji_Code = 1
                Case "##"
                    ST_Moji_Code = 2
                Case "**"
                    ST_Moji_Code = 3
                Case Else
                    MsgBox("ＴＲＣのファイル形式ではありません。", vbCritical, "TRC取り込みエラー")
                    FileClose(filNumb)
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
            End Select
            ' Closed so the main pass can reopen the copy and start again from its first line,
            ' which that pass handles as a header line.
            FileClose(filNumb)
            ' The rest of the import runs only when Dir found the chosen file; otherwise control
            ' goes straight to the list rebuild and the completion message at the end.
            If Len(strfilename) > 0 Then
                ' One connection and one command object are reused for four separate steps below;
                ' each step sets the connection string, opens, and closes again in its Finally
                ' block.
                Dim TRC_DBcon As New OleDb.OleDbConnection
                Dim TRC_DBcom As New OleDb.OleDbCommand
                Dim TRC_DBrd As OleDb.OleDbDataReader
                Dim Sql As String
                ' Six-character tags cut from the 学習件名 mapping entry, in configured order. A tag's
                ' position here becomes part of the sort key for 学習件名 pieces: zero-based in KEYNo
                ' and one-based in KariNo.
                Dim _arr As New ArrayList
                Dim MARCNO_ICH As List(Of String) = New List(Of String)
                Dim MARCNO_OverWrite As Integer = 0
                Dim TAKEI_ICH As List(Of String) = New List(Of String)
                Dim TAKEI_OverWrite As Integer = 0
                Dim BUNRUI_ICH As List(Of String) = New List(Of String)
                Dim BUNRUI_OverWrite As Integer = 0
                Dim FUKI_ICH As List(Of String) = New List(Of String)
                Dim FUKI_OverWrite As Integer = 0
                Dim HANKEI_ICH As List(Of String) = New List(Of String)
                Dim HANKEI_OverWrite As Integer = 0
                Dim KAKAKU_ICH As List(Of String) = New List(Of String)
                Dim KAKAKU_OverWrite As Integer = 0
                Dim HANNEN_ICH As List(Of String) = New List(Of String)
                Dim HANNEN_OverWrite As Integer = 0
                Dim PAGE_ICH As List(Of String) = New List(Of String)
                Dim PAGE_OverWrite As Integer = 0
                Dim SYUP_ICH As List(Of String) = New List(Of String)
                Dim SYUP_OverWrite As Integer = 0
                Dim TOSYO_ICH As List(Of String) = New List(Of String)
                Dim TOSYO_OverWrite As Integer = 0
                Dim BET_ICH As List(Of String) = New List(Of String)
                Dim BET_OverWrite As Integer = 0
                Dim KANSA_ICH As List(Of String) = New List(Of String)
                Dim KANSA_OverWrite As Integer = 0
                Dim RIYO_ICH As List(Of String) = New List(Of String)
                Dim RIYO_OverWrite As Integer = 0
                Dim KENM_ICH As List(Of String) = New List(Of String)
                Dim KENM_OverWrite As Integer = 0
                Dim FKSYO_ICH As List(Of String) = New List(Of String)
                Dim FKSYO_OverWrite As Integer = 0
                Dim FKSYOKANA_ICH As List(Of String) = New List(Of String)
                Dim FKSYOKANA_OverWrite As Integer = 0
                Dim SYOMEI_ICH As List(Of String) = New List(Of String)
                Dim SYOMEI_OverWrite As Integer = 0
                Dim SYOMEIKANA_ICH As List(Of String) = New List(Of String)
                Dim SYOMEIKANA_OverWrite As Integer = 0
                Dim TYOSYA_ICH As List(Of String) = New List(Of String)
                Dim TYOSYA_OverWrite As Integer = 0
                Dim TYOSYAKANA_ICH As List(Of String) = New List(Of String)
                Dim TYOSYAKANA_OverWrite As Integer = 0
                Dim SOSYO_ICH As List(Of String) = New List(Of String)
                Dim SOSYO_OverWrite As Integer = 0
                Dim SOSYOKANA_ICH As List(Of String) = New List(Of String)
                Dim SOSYOKANA_OverWrite As Integer = 0
                Dim NAIYOU_ICH As List(Of String) = New List(Of String)
                Dim NAIYOU_OverWrite As Integer = 0
                Dim CYUKI_ICH As List(Of String) = New List(Of String)
                Dim CYUKI_OverWrite As Integer = 0
                Dim ISBN_ICH As List(Of String) = New List(Of String)
                Dim ISBN_OverWrite As Integer = 0
                ' Character position in the 学習件名 tag text; each step moves 7 characters, reading a
                ' six-character tag and skipping the one separator after it.
                Dim Slide As Long
                ' Three-digit sequence and key numbers that prefix each 学習件名 entry in aDataArray,
                ' so sorting those strings orders entries by sequence first and then by the tag's
                ' position in _arr.
                Dim SQUENCENo As String
                Dim KEYNo As String
                Dim Cr_N As String
                ' Pieces of an aDataArray entry split on Text_WK_Delimiter: the six-character
                ' prefix, the tag, and the value.
                Dim GakSplit() As String
                Dim GakPiece As String
                Dim PageStr As String
                Dim StrMarcNo_Tag As String
                Dim StrBaitai_Tag As String
                Dim StrBunrui_Tag As String
                Dim StrFuki_Tag As String
                Dim StrHankei_Tag As String
                Dim StrKakaku_Tag As String
                Dim StrHannen_Tag As String
                Dim StrPage_Tag As String
                Dim StrSyupan_Tag As String
                Dim StrTosyo_Tag As String
                Dim StrBetu_Tag As String
                Dim StrKansatu_Tag As String
                Dim StrRiyo_Tag As String
                Dim StrKenmei_Tag As String
                Dim StrFkSyomei_Tag As String
                Dim StrFkSyomeiKana_Tag As String
                Dim StrSyomei_Tag As String
                Dim StrSyomeiKana_Tag As String
                Dim StrTyosya_Tag As String
                Dim StrTyosyaKana_Tag As String
                Dim StrSosyo_Tag As String
                Dim StrSosyoKana_Tag As String
                Dim StrNaiyou_Tag As String
                Dim StrCyuki_Tag As String
                Dim StrISBN_Tag As String
                ' CReateNo, CReateID and CReateTK each report success as a Boolean; on failure a
                ' fallback of 0, "0" or an empty string is used so the import still proceeds.
                ' MaxTourokuNo later fills Text_WK_F8 when a record has none.
                If Not CReateNo(MaxTourokuNo) Then
                    MaxTourokuNo = 0
                End If
                If Not CReateID(MaxID) Then
                    MaxID = "0"
                End If
                If Not CReateTK(TK) Then
                    TK = ""
                End If
                ' Formatting to yyyy/MM/dd and converting back drops the time of day, so
                ' Text_WK_F40 holds today's date at midnight.
                Text_WK_F40 = CDate(Format(Now, "yyyy/MM/dd"))
                ' Rows come back in SeqNo order, which fixes the TRCD_DAT slot of each field and
                ' so decides which entry wins when two entries' tags both match the same line.
                Sql = "SELECT * FROM Ｔ＿ＴＲＣＤ取込ﾕｰﾃｨﾘﾃｨ Order by SeqNo"
                Try
                    TRC_DBcon.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" &
                                                 Application.StartupPath & "\BOOKDATA\TrcDB.mdb"
                    TRC_DBcom.Connection = TRC_DBcon
                    TRC_DBcom.CommandText = Sql
                    TRC_DBcon.Open()
                    TRC_DBrd = TRC_DBcom.ExecuteReader()
                    If TRC_DBrd.HasRows Then
                        Do While TRC_DBrd.Read()
                            ' i starts at 0 from its Long default and each row fills the next
                            ' TRCD_DAT slot; the tag search in the main pass walks slots 0 to
                            ' dNMax in this same order.
                            With TRCD_DAT(i)
                                .TRCD_Name = TRC_DBrd("台帳フィールド名")
                                .TRCD_No = TRC_DBrd("台帳フィールドNo")
                                .TRCD_Type = TRC_DBrd("台帳フィールドタイプ")
                                .TRCD_Tag = TRC_DBrd("タグ")
                                .TRCD_Item = TRC_DBrd("全角半角フラグ")
                            End With
                            ' The 学習件名 tag text is cut into six-character tags at positions 1, 8,
                            ' 15 and so on. For "641C00 642C00" (13 characters) Slide takes 1 and
                            ' 8, giving 641C00 and 642C00, then stops at 15.
                            If TRC_DBrd("台帳フィールド名") = "学習件名" Then
                                Slide = 1
                                Do Until Slide >= Len(TRCD_DAT(i).TRCD_Tag)
                                    _arr.Add(Mid(TRCD_DAT(i).TRCD_Tag, Slide, 6))
                                    Slide = Slide + 7
                                Loop
                            End If
                            ' Only the fields named in these branches get a tag list and overwrite
                            ' flag; 学習件名 is handled through _arr instead, and any other field name
                            ' in the table gets neither.
                            If TRC_DBrd("台帳フィールド名") = "TRCMARCNO" Then
                                ' VB compares Nothing as equal to "", so a null tag and a
                                ' blank tag both skip the store and leave the field's list and
                                ' overwrite flag unchanged.
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    ' Each field gets its own tag list and overwrite flag, filled
                                    ' from the configured tag text, and the same pair is
                                    ' passed to Tagデータの出力 when a record is written. A new
                                    ' field needs a branch here, a case in the line switch,
                                    ' and a flush step in both flush blocks.
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, MARCNO_ICH, MARCNO_OverWrite) Then
                                        ' A failed store shows a message naming the field, but the
                                        ' import carries on; that field keeps whatever its list
                                        ' and flag held before.
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            ' 分類記号 fills two lists from the same tag text, BUNRUI and TAKEI,
                            ' because the line handler later sends each value to one or the other
                            ' by its narrowed length.
                            If TRC_DBrd("台帳フィールド名") = "分類記号" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, BUNRUI_ICH, BUNRUI_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, TAKEI_ICH, TAKEI_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "付記事項" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, FUKI_ICH, FUKI_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "判型" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, HANKEI_ICH, HANKEI_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "価格" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, KAKAKU_ICH, KAKAKU_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "版年" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, HANNEN_ICH, HANNEN_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "頁数" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, PAGE_ICH, PAGE_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "出版社" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, SYUP_ICH, SYUP_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "図書記号" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, TOSYO_ICH, TOSYO_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "別置記号" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, BET_ICH, BET_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "巻冊記号" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, KANSA_ICH, KANSA_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "利用対象" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, RIYO_ICH, RIYO_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "件名" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, KENM_ICH, KENM_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "副書名" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, FKSYO_ICH, FKSYO_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "副書名ｶﾅ" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, FKSYOKANA_ICH, FKSYOKANA_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "書名" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, SYOMEI_ICH, SYOMEI_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "書名ｶﾅ" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, SYOMEIKANA_ICH, SYOMEIKANA_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "著者名" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, TYOSYA_ICH, TYOSYA_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "著者名ｶﾅ" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, TYOSYAKANA_ICH, TYOSYAKANA_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "叢書名等" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, SOSYO_ICH, SOSYO_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "叢書名等ｶﾅ" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, SOSYOKANA_ICH, SOSYOKANA_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "内容紹介" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, NAIYOU_ICH, NAIYOU_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "注記" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, CYUKI_ICH, CYUKI_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            If TRC_DBrd("台帳フィールド名") = "ISBN" Then
                                If TRCD_DAT(i).TRCD_Tag?.Trim <> "" Then
                                    If Not 台帳のTRCDTag格納(TRCD_DAT(i).TRCD_Tag, ISBN_ICH, ISBN_OverWrite) Then
                                        MessageBox.Show(TRC_DBrd("台帳フィールド名") + "台帳のTRCDTag格納失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End If
                                End If
                            End If
                            ' Advances to the next TRCD_DAT slot for the next mapping row, whether
                            ' or not the row matched a named field.
                            i = i + 1
                        Loop
                    End If
                Catch ex As Exception
                    If TRC_DBcon IsNot Nothing Then
                        TRC_DBcon.Close()
                    End If
                    MessageBox.Show("TRCDデータ取込み異常終了しました。", "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                Finally
                    ' Closing an OleDbConnection that is already closed does nothing, so running
                    ' Close in both Catch and Finally does not raise a second error.
                    If TRC_DBcon IsNot Nothing Then
                        TRC_DBcon.Close()
                    End If
                End Try
                ' TRC_CD holds the 利用対象 code-to-name pairs used to expand codes when a record is
                ' flushed; this first query only counts the rows so the array can be sized.
                Dim TRC_CD() As Tag121C_Code = Nothing
                Dim DBOpen_Cnt As Integer = 0
                Dim ConStr As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"
                Try
                    TRC_DBcon.ConnectionString = ConStr
                    TRC_DBcom.Connection = TRC_DBcon
                    TRC_DBcom.CommandText = "select * FROM Ｔ＿利用対象"
                    TRC_DBcon.Open()
                    TRC_DBrd = TRC_DBcom.ExecuteReader()
                    Do While TRC_DBrd.Read()
                        DBOpen_Cnt = DBOpen_Cnt + 1
                    Loop
                    ' ReDim with the row count gives count+1 slots, 0 to count. The expansion loop
                    ' stops at UBound-1, so the extra last slot is never read; with no rows UBound
                    ' is 0 and expansion is skipped altogether.
                    ReDim TRC_CD(DBOpen_Cnt)
                Catch ex As Exception
                    If TRC_DBcon IsNot Nothing Then
                        TRC_DBcon.Close()
                    End If
                Finally
                    If TRC_DBcon IsNot Nothing Then
                        TRC_DBcon.Close()
                    End If
                End Try
                '利用対象の資料形態コードはコード字数の大きい順にする
                Try
                    TRC_DBcon.ConnectionString = ConStr
                    TRC_DBcom.Connection = TRC_DBcon
                    ' Codes are sorted by length, longest first, then by code and SeqNo. Replacing
                    ' longer codes before shorter ones keeps a short code from rewriting part of a
                    ' longer one: with codes AB and A, replacing A first would turn AB into the
                    ' name of A followed by B.
                    Sql = "SELECT Len([コード]) AS コード長,* FROM Ｔ＿利用対象 Order by  Len([コード]) DESC,[コード],SeqNo"
                    TRC_DBcom.CommandText = Sql
                    TRC_DBcon.Open()
                    TRC_DBrd = TRC_DBcom.ExecuteReader()
                    If TRC_DBrd.HasRows Then
                        ' i is reused from the mapping load and must restart at 0 so TRC_CD fills
                        ' from its first slot.
                        i = 0
                        Do While TRC_DBrd.Read()
                            ' CDLen takes the length computed by the query under the alias コード長;
                            ' each column is trimmed before it is kept.
                            TRC_CD(i).CDLen = Trim(TRC_DBrd("コード長"))
                            TRC_CD(i).Cd = Trim(TRC_DBrd("コード"))
                            TRC_CD(i).Nm = Trim(TRC_DBrd("名称"))
                            i = i + 1
                        Loop
                    End If
                Catch ex As Exception
                    If TRC_DBcon IsNot Nothing Then
                        TRC_DBcon.Close()
                    End If
                Finally
                    If TRC_DBcon IsNot Nothing Then
                        TRC_DBcon.Close()
                    End If
                End Try
                ' TRCD is emptied before any line is read, so a failure after this point leaves
                ' the table holding only the records inserted so far. A failure in this step
                ' aborts with the cursor restored.
                Try
                    TRC_DBcon.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\BOOKDATA\TrcDB.mdb"
                    Sql = "DELETE * FROM TRCD"
                    TRC_DBcom.Connection = TRC_DBcon
                    TRC_DBcom.CommandText = Sql
                    TRC_DBcon.Open()
                    ' ExecuteReader is what runs the DELETE statement here; nothing is read from
                    ' its result.
                    TRC_DBrd = TRC_DBcom.ExecuteReader()
                Catch ex As Exception
                    If TRC_DBcon IsNot Nothing Then
                        TRC_DBcon.Close()
                    End If
                    MessageBox.Show("TRCDデータ取込み異常終了しました。", "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                Finally
                    If TRC_DBcon IsNot Nothing Then
                        TRC_DBcon.Close()
                    End If
                End Try

                ' Working strings for individual fields. Most cases build one, store it and clear
                ' it again, so its value does not carry over to the next line.
                Dim SosyoMei As String = ""
                Dim SosyoKana As String = ""
                Dim TyosyaMei As String = ""
                Dim TyosyaKana As String = ""
                Dim KenMei As String = ""
                ' Collects the 学習件名 entries of the current record as strings of sequence number,
                ' key number, delimiter, tag, delimiter and value; at flush time it is sorted and
                ' joined into Text_WK_GakSyuKnNm.
                Dim aDataArray As New ArrayList
                Dim GakuText As String = ""
                ' Per-record value lists, one per field, filled by データのTag文言格納 while lines are
                ' read and emptied at each flush; the matching _Out string receives the joined
                ' result from Tagデータの出力.
                Dim StrMarcNo As List(Of String) = New List(Of String)
                Dim StrMarcNo_Out As String = ""
                Dim StrBaitai As List(Of String) = New List(Of String)
                Dim StrBaitai_Out As String = ""
                Dim StrBunrui As List(Of String) = New List(Of String)
                Dim StrBunrui_Out As String = ""
                Dim StrFuki As List(Of String) = New List(Of String)
                Dim StrFuki_Out As String = ""
                Dim StrHankei As List(Of String) = New List(Of String)
                Dim StrHankei_Out As String = ""
                Dim StrKakaku As List(Of String) = New List(Of String)
                Dim StrKakaku_Out As String = ""
                Dim StrHannen As List(Of String) = New List(Of String)
                Dim StrHannen_Out As String = ""
                Dim StrPage As List(Of String) = New List(Of String)
                Dim StrPage_Out As String = ""
                Dim StrSyupan As List(Of String) = New List(Of String)
                Dim StrSyupan_Out As String = ""
                Dim StrTosyo As List(Of String) = New List(Of String)
                Dim StrTosyo_Out As String = ""
                Dim StrBetu As List(Of String) = New List(Of String)
                Dim StrBetu_Out As String = ""
                Dim StrKansatu As List(Of String) = New List(Of String)
                Dim StrKansatu_Out As String = ""
                Dim StrRiyo As List(Of String) = New List(Of String)
                Dim StrRiyo_Out As String = ""
                Dim StrKenmei As List(Of String) = New List(Of String)
                Dim StrKenmei_Out As String = ""
                Dim StrFkSyomei As List(Of String) = New List(Of String)
                Dim StrFkSyomei_Out As String = ""
                Dim StrFkSyomeiKana As List(Of String) = New List(Of String)
                Dim StrFkSyomeiKana_Out As String = ""
                Dim StrSyomei As List(Of String) = New List(Of String)
                Dim StrSyomei_Out As String = ""
                Dim StrSyomeiKana As List(Of String) = New List(Of String)
                Dim StrSyomeiKana_Out As String = ""
                Dim StrTyosya As List(Of String) = New List(Of String)
                Dim StrTyosya_Out As String = ""
                Dim StrTyosyaKana As List(Of String) = New List(Of String)
                Dim StrTyosyaKana_Out As String = ""
                Dim StrSosyo As List(Of String) = New List(Of String)
                Dim StrSosyo_Out As String = ""
                Dim StrSosyoKana As List(Of String) = New List(Of String)
                Dim StrSosyoKana_Out As String = ""
                Dim StrNaiyou As List(Of String) = New List(Of String)
                Dim StrNaiyou_Out As String = ""
                Dim StrCyuki As List(Of String) = New List(Of String)
                Dim StrCyuki_Out As String = ""
                Dim StrISBN As List(Of String) = New List(Of String)
                Dim StrISBN_Out As String = ""
                ' Field name of the previous matched line, used only for the consecutive-line
                ' count in the status bar.
                Dim SV_Name As String = ""

                ' Reopens the copy with the file number used for the format probe; the first line
                ' is read again and goes through header handling like any other header.
                FileOpen(filNumb, PATHMEI, OpenMode.Input)
                StatusBar1.Text = "[ " & PATHMEI & " ] を読み込み中..."
                StatusBar1.Refresh()
                JPTR = 0
                ' Number of 学習件名 lines in the current record; a non-zero count makes the flush
                ' build Text_WK_GakSyuKnNm.
                Dim DB_cnt As Integer = 0
                ' Main pass: each line is either a header, which may end the previous record and
                ' write it, or a data line, which adds to the current record.
                Do While Not EOF(filNumb)
                    Line = ""
                    TestStr1 = ""
                    Line = LineInput(filNumb)

                    ' Trimming removes leading spaces, so the tag is always the first six
                    ' characters of the trimmed line.
                    Line = Trim(Line)

                    If ST_Moji_Code = 2 Then
                        TstTag = Strings.Left(Line, 6)
                    Else
                        TstTag = Strings.Left(Line, 6)
                    End If
                    ' Blank lines are skipped without touching any record state.
                    If TstTag = "" Then
                        Continue Do
                    End If
                    ' Lines whose first two characters are not one of the four header prefixes are
                    ' data lines; everything else goes to the header handling further down.
                    If Mid(Line, 1, 2) <> "HD" And
                       Mid(Line, 1, 2) <> "HT" And
                       Mid(Line, 1, 2) <> "##" And
                       Mid(Line, 1, 2) <> "**" Then

                        ' Fixed-column fields are read only after an ML header has raised TTYPE
                        ' above 1. Each value starts at column 10; for example 907A00 takes
                        ' columns 10 to 30 into Text_WK_F8, and 912A00 takes columns 10 to 16 into
                        ' Text_WK_F5.
                        If TTYPE > 1 Then
                            Select Case TstTag
                                Case "907A00"
                                    Text_WK_F8 = Trim(Mid(Line, 10, 21))

                                Case "908A00"
                                    Text_WK_F1 = Trim(Mid(Line, 10, 10))

                                Case "909A00"
                                    Text_WK_F2 = Trim(Mid(Line, 10, 20))

                                Case "910A00"
                                    Text_WK_F3 = Trim(Mid(Line, 10, 20))

                                Case "911A00"
                                    Text_WK_F4 = Trim(Mid(Line, 10, 20))

                                Case "912A00"
                                    Text_WK_F5 = Trim(Mid(Line, 10, 7))

                                Case "913A00"
                                    Text_WK_F6 = Trim(Mid(Line, 10, 7))

                                ' 920A00 fills Text_WK_F30 from columns 10 to 29; the other
                                ' fixed-column variables can be overwritten later by the field
                                ' cases that reuse them.
                                Case "920A00"
                                    Text_WK_F30 = Trim(Mid(Line, 10, 20))

                            End Select
                        End If

                        If Mid(Line, 1, 2) = "**" Then
                            If Mid(Line, 4, 2) <> "ML" Then
                                TTYPE = 3
                            End If
                        End If

                        ' Data lines are matched against the mapping only while Tag_Count is at
                        ' most 1, that is, before a second non-ML ** header has been counted.
                        If Tag_Count <= 1 Then
                            ' TNo is reset for every parsed data line before the search starts.
                            TNo = 0

                            ' Formats ## and ** carry the value from column 10. HD and HT carry it
                            ' from column 12 with one trailing character that is dropped, so a
                            ' remainder of "ABCX" becomes "ABC"; Math.Max keeps the length at 0
                            ' for an empty remainder instead of −1.
                            If ST_Moji_Code = 2 Or ST_Moji_Code = 3 Then
                                TestStr1 = Mid(Line, 10)
                            Else
                                TestStr1 = Mid(Line, 12)
                                TestStr1 = Trim(Strings.Left(TestStr1, Math.Max(Len(TestStr1) - 1, 0)))
                            End If
                            ' Per-line reset so nothing from the previous line's match survives
                            ' into this one.
                            TstSV = DBNull.Value
                            Sec_Nm = ""
                            TagNo = 0
                            ' Linear search over the mapping entries in SeqNo order; the first
                            ' entry with a matching tag wins, and i ends at dNMax+1 when none
                            ' matches.
                            For i = 0 To dNMax
                                PosCnt = 0
                                Pos = 0
                                ' Rebuilt for each entry: the tag text with ">" turned into
                                ' spaces, ready to be split into individual tags.
                                Dim TRCD_Tag_Buf As String = Nothing
                                ' ">" in the tag text is treated like a space, so "251A00>251B00"
                                ' and "251A00 251B00" list the same two tags.
                                If TRCD_DAT(i).TRCD_Tag.Contains(">") Then
                                    TRCD_Tag_Buf = TRCD_DAT(i).TRCD_Tag.Trim.Replace(">", " ")
                                Else
                                    TRCD_Tag_Buf = TRCD_DAT(i).TRCD_Tag.Trim
                                End If
                                ' Consecutive spaces give empty pieces; those have length 0 and
                                ' are skipped in both branches below.
                                Dim strTag() As String = Split(TRCD_Tag_Buf, " ", -1, CompareMethod.Text)
                                Dim str_Tag As String = Nothing
                                Dim str_Tag2 As String = Nothing
                                Dim TagLength As Integer = 0
                                Dim TagCnt As Integer = 0
                                ' Single-tag entry: "*" is removed and up to six remaining
                                ' characters are compared with the start of the line's tag, so "*"
                                ' acts as a trailing wildcard. "25****" becomes "25" and matches
                                ' 251A00, 252B00 or any other tag starting with 25.
                                If UBound(strTag) = 0 Then
                                    str_Tag = strTag(0).Trim
                                    str_Tag2 = str_Tag.Replace("*", "")
                                    TagLength = str_Tag2.Length
                                    If TagLength > 0 Then
                                        If TagLength > 6 Then
                                            TagLength = 6
                                        End If
                                        TagCnt = 0
                                        If Mid(str_Tag2, 1, TagLength) = Mid(TstTag, 1, TagLength) Then
                                            TagCnt = TagCnt + 1
                                            PosCnt = PosCnt + 1
                                        End If
                                        Pos = PosCnt
                                    End If
                                Else
                                    ' Multi-tag entry: the first piece that matches is used,
                                    ' PosCnt records its index, and TagLength keeps that piece's
                                    ' compared length for the lookup after the loop.
                                    For j As Integer = 0 To UBound(strTag)
                                        str_Tag = strTag(j).Trim
                                        str_Tag2 = str_Tag.Replace("*", "")
                                        TagLength = str_Tag2.Length
                                        If TagLength > 0 Then
                                            If TagLength > 6 Then
                                                TagLength = 6
                                            End If
                                            If Mid(str_Tag2, 1, TagLength) = Mid(TstTag, 1, TagLength) Then
                                                TagCnt = TagCnt + 1
                                                PosCnt = j
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                                ' Pos is recomputed as the one-based position of the matched
                                ' prefix within the original tag text. For "251A00>251B00" and a
                                ' line tagged 251B00, IndexOf returns 7, Pos becomes 8, and Sec_Nm
                                ' below is "251B00".
                                If TagCnt > 0 Then
                                    TagNo = i
                                    ' The prefix is searched in the untouched tag text, so ">" and
                                    ' "*" characters still count toward the position found.
                                    Dim iposUser As Integer = TRCD_DAT(TagNo).TRCD_Tag.IndexOf(Mid(TstTag, 1, TagLength))
                                    If iposUser >= 0 Then
                                        Pos = iposUser + 1
                                    End If
                                    Exit For

                                End If
                            Next
                            ' i is below dNMax+1 only when the search exited early on a match;
                            ' unmatched lines skip field handling and only the 391A00 check below
                            ' can apply.
                            If i < dNMax + 1 Then
                                If SV_Name <> TRCD_DAT(TagNo).TRCD_Name Then
                                    SV_NameCnt = 0
                                    SV_Name = TRCD_DAT(TagNo).TRCD_Name
                                Else
                                    SV_NameCnt = SV_NameCnt + 1
                                End If
                                ' ToString("#") shows nothing for a count of 0, so the first line
                                ' of a field shows no number.
                                StatusBar1.Text = "[ " & JPTR & " ] 件目  [ " & TRCD_DAT(TagNo).TRCD_Name & " ] 処理中 ...  " & SV_NameCnt.ToString("#")
                                StatusBar1.Refresh()

                                ' For a wildcard entry this yields the configured spelling: with
                                ' "25****" the prefix "25" is found at position 1 and Sec_Nm is
                                ' "25****".
                                Sec_Nm = Mid(TRCD_DAT(TagNo).TRCD_Tag, Pos, 6)

                                ' Each case cleans the value its own way and, if anything is left,
                                ' stores it with the raw line in the field's list through
                                ' データのTag文言格納. Case names must equal 台帳フィールド名 in the mapping table
                                ' exactly, including half-width katakana.
                                Select Case TRCD_DAT(TagNo).TRCD_Name
                                    Case "著者名ふりがな"
                                        ' The ふりがな and かな cases only accumulate into kana strings,
                                        ' appending each line's value after a space and narrowing
                                        ' the result; they store nothing in a per-field list.
                                        TstSV = TyosyaKana & " " & ChrChng(ChrChng(ChrChng(TestStr1, "／", ""), "，", " "), "/", " ")
                                        TyosyaKana = Trim(StrConv(TstSV, vbNarrow))
                                        ' Kana longer than 254 characters is cut to its first 255.
                                        If Len(TyosyaKana) > 254 Then
                                            TyosyaKana = TyosyaKana.Substring(0, 255)
                                        End If
                                    Case "書名ふりがな"
                                        ' Title kana accumulates across lines with a space between
                                        ' values; "／" is removed and "/" becomes a space through
                                        ' ChrChng.
                                        TstSV = SyomeiKana & " " & ChrChng(ChrChng(TestStr1, "／", ""), "/", " ")
                                        SyomeiKana = Trim(StrConv(TstSV, vbNarrow))
                                    Case "叢書名等かな"
                                        TstSV = SosyoKana & " " & ChrChng(ChrChng(TestStr1, "／", ""), "/", " ")
                                        SosyoKana = Trim(StrConv(TstSV, vbNarrow))
                                    Case "ISBN"
                                        ' The ISBN is narrowed, then ChrChng removes half- and
                                        ' full-width hyphens: "4-12-345678-9" becomes
                                        ' "4123456789".
                                        Text_WK_F14 = StrConv(Trim(TestStr1), vbNarrow)
                                        TstSV = Trim(ChrChng(ChrChng(Text_WK_F14, "-", ""), "－", ""))
                                        ' Blank results are not stored, so the count stays at zero
                                        ' and the flush leaves Text_WK_ISBN as it was before this
                                        ' record.
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrISBN_Tag = Strings.Left(Line, 6)
                                            ' On success the per-record count goes up; the flush
                                            ' uses that count to decide whether to join this
                                            ' field's list at all.
                                            If データのTag文言格納(TstSV, Line, ISBN_ICH, StrISBN) Then
                                                StrISBN_Cnt = StrISBN_Cnt + 1
                                            Else
                                                MessageBox.Show(StrISBN_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        ' Cleared after storing so the next line starts without a
                                        ' leftover value.
                                        TstSV = ""
                                        Text_WK_F14 = ""
                                    Case "注記"
                                        ' Notes keep their full-width characters; only "／" is
                                        ' removed.
                                        Text_WK_F20 = ChrChng(TestStr1, "／", "")
                                        TstSV = Text_WK_F20.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrCyuki_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, CYUKI_ICH, StrCyuki) Then
                                                StrCyuki_Cnt = StrCyuki_Cnt + 1
                                            Else
                                                MessageBox.Show(StrCyuki_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F20 = ""
                                    Case "内容紹介"
                                        Text_WK_F11 = ChrChng(TestStr1, "／", "")
                                        TstSV = Text_WK_F11.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrNaiyou_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, NAIYOU_ICH, StrNaiyou) Then
                                                StrNaiyou_Cnt = StrNaiyou_Cnt + 1
                                            Else
                                                MessageBox.Show(StrNaiyou_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F11 = ""
                                    Case "叢書名等ｶﾅ"
                                        SosyoKana = ChrChng(ChrChng(TestStr1, "／", ""), "/", " ")
                                        ' This ｶﾅ spelling of the field (half-width katakana) is
                                        ' handled differently from the かな case above: the value is
                                        ' narrowed and stored per line instead of accumulated.
                                        TstSV = StrConv(SosyoKana.Trim, vbNarrow)
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrSosyoKana_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, SOSYOKANA_ICH, StrSosyoKana) Then
                                                StrSosyoKana_Cnt = StrSosyoKana_Cnt + 1
                                            Else
                                                MessageBox.Show(StrSosyoKana_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        SosyoKana = ""
                                    Case "叢書名等"
                                        SosyoMei = ""
                                        SosyoMei = ChrChng(ChrChng(ChrChng(TestStr1, "／", ""), "/", " "), "∥", " ")
                                        ' Series name: ChrChng removes "／" and turns "/" and "∥"
                                        ' into spaces before the value is trimmed and stored.
                                        TstSV = SosyoMei.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrSosyo_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, SOSYO_ICH, StrSosyo) Then
                                                StrSosyo_Cnt = StrSosyo_Cnt + 1
                                            Else
                                                MessageBox.Show(StrSosyo_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        SosyoMei = ""
                                    Case "著者名ｶﾅ"
                                        TyosyaKana = ChrChng(ChrChng(TestStr1, "／", ""), "/", " ")
                                        ' Every space is removed from the author kana, then it is
                                        ' cut to 255 characters when longer than 254.
                                        TstSV = TyosyaKana.Trim.Replace(" ", "")
                                        If Len(TstSV) > 254 Then
                                            TstSV = TstSV.ToString.Substring(0, 255)
                                        End If
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrTyosyaKana_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, TYOSYAKANA_ICH, StrTyosyaKana) Then
                                                StrTyosyaKana_Cnt = StrTyosyaKana_Cnt + 1
                                            Else
                                                MessageBox.Show(StrTyosyaKana_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        TyosyaKana = ""
                                    Case "著者名"
                                        TyosyaMei = ""
                                        TyosyaMei = ChrChng(ChrChng(ChrChng(ChrChng(ChrChng(TestStr1, "'", "’"), "?", "-"), "／", ""), "/", " "), "∥", " ")
                                        ' Author name: ChrChng turns an ASCII apostrophe into "’"
                                        ' and "?" into "-", removes "／", and turns "/" and "∥"
                                        ' into spaces.
                                        TstSV = TyosyaMei.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrTyosya_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, TYOSYA_ICH, StrTyosya) Then
                                                StrTyosya_Cnt = StrTyosya_Cnt + 1
                                            Else
                                                MessageBox.Show(StrTyosya_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        TyosyaMei = ""
                                    Case "書名ｶﾅ"
                                        SyomeiKana = ""
                                        ' Title kana: full-width "－" becomes a space, and both
                                        ' kinds of slash are removed rather than turned into
                                        ' spaces.
                                        SyomeiKana = Trim(ChrChng(ChrChng(ChrChng(TestStr1, "－", " "), "／", ""), "/", ""))
                                        TstSV = SyomeiKana
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrSyomeiKana_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, SYOMEIKANA_ICH, StrSyomeiKana) Then
                                                StrSyomeiKana_Cnt = StrSyomeiKana_Cnt + 1
                                            Else
                                                MessageBox.Show(StrSyomeiKana_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        SyomeiKana = ""
                                    Case "書名"
                                        Syomei = ""
                                        Syomei = ChrChng(ChrChng(ChrChng(ChrChng(TestStr1, "'", "’"), "?", "-"), "／", ""), "/", " ")
                                        ' The title gets the same substitutions as the author name
                                        ' except "∥". Syomei is not declared in this method, so
                                        ' this assignment and the clear after storing change
                                        ' shared state.
                                        TstSV = Syomei.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrSyomei_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, SYOMEI_ICH, StrSyomei) Then
                                                StrSyomei_Cnt = StrSyomei_Cnt + 1
                                            Else
                                                MessageBox.Show(StrSyomei_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Syomei = ""
                                    Case "副書名ｶﾅ"
                                        FkSyomeiKana = ""
                                        ' Subtitle kana is cleaned exactly like the title kana.
                                        FkSyomeiKana = Trim(ChrChng(ChrChng(ChrChng(TestStr1, "－", " "), "／", ""), "/", ""))
                                        TstSV = FkSyomeiKana.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrFkSyomeiKana_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, FKSYOKANA_ICH, StrFkSyomeiKana) Then
                                                StrFkSyomeiKana_Cnt = StrFkSyomeiKana_Cnt + 1
                                            Else
                                                MessageBox.Show(StrFkSyomeiKana_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        FkSyomeiKana = ""
                                    Case "副書名"
                                        FkSyomei = ""
                                        FkSyomei = ChrChng(ChrChng(ChrChng(ChrChng(TestStr1, "'", "’"), "?", "-"), "／", ""), "/", " ")
                                        ' Subtitle gets the title's substitutions; FkSyomei, like
                                        ' Syomei, is declared outside this method.
                                        TstSV = FkSyomei.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrFkSyomei_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, FKSYO_ICH, StrFkSyomei) Then
                                                StrFkSyomei_Cnt = StrFkSyomei_Cnt + 1
                                            Else
                                                MessageBox.Show(StrFkSyomei_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        FkSyomei = ""
                                    Case "件名"
                                        KenMei = ""
                                        KenMei = ChrChng(ChrChng(ChrChng(TestStr1, "－", " "), "／", ""), "/", "")
                                        TstSV = KenMei.Trim.Replace(" ", "").Replace("　", "")
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrKenmei_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, KENM_ICH, StrKenmei) Then
                                                StrKenmei_Cnt = StrKenmei_Cnt + 1
                                            Else
                                                MessageBox.Show(StrKenmei_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        KenMei = ""
                                    Case "学習件名"
                                        ' 学習件名 lines are not stored through データのTag文言格納; they go
                                        ' into aDataArray and are assembled into one text at flush
                                        ' time.
                                        DB_cnt = DB_cnt + 1
                                        Cr_N = Strings.Left(Line, 6)
                                        TstSV = " " & TestStr1.Trim.Replace("，", "／").Replace(",", "／")
                                        ' Commas, full- or half-width, have already become "／" and
                                        ' now all spaces are removed: "算数，理科" becomes "算数／理科".
                                        TstSV = TstSV.ToString.Trim.Replace(" ", "").Replace("　", "")
                                        '取得したタグから、科目キーが何番目にあるか
                                        '無かった時は999
                                        SQUENCENo = 999
                                        KEYNo = 999

                                        ' The sequence number is characters 7 and 8 of the line
                                        ' padded to three digits, so a line starting "641C0002"
                                        ' gives "002".
                                        SQUENCENo = Strings.Right("000" & Mid(Line, 7, 2), 3)
                                        ' KEYNo becomes the zero-based index of this tag in _arr,
                                        ' padded to three digits; a tag not listed there keeps
                                        ' 999. The loop reuses i, which is free here because the
                                        ' mapping search for this line has finished.
                                        For i = 0 To _arr.Count - 1
                                            If _arr(i) = Cr_N Then
                                                KEYNo = Strings.Right("000" & i.ToString, 3)
                                                Exit For
                                            End If
                                        Next
                                        ' Entry layout: six-character prefix (sequence, then key),
                                        ' delimiter, tag, delimiter, value. Sorting these strings
                                        ' later orders them by sequence and then by tag position.
                                        aDataArray.Add((SQUENCENo & KEYNo & Text_WK_Delimiter & Cr_N & Text_WK_Delimiter) + TstSV)
                                        TstSV = ""

                                    Case "利用対象"
                                        RiyoTaiSyo = ""
                                        ' RiyoTaiSyo is declared outside this method; it is built,
                                        ' narrowed into TstSV and cleared again after storing.
                                        RiyoTaiSyo = ChrChng(ChrChng(TestStr1, "／", ""), "/", " ")
                                        ' 利用対象 codes are stored narrowed; they are expanded into
                                        ' names only at flush time from TRC_CD.
                                        TstSV = StrConv(RiyoTaiSyo.Trim, vbNarrow)
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrRiyo_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, RIYO_ICH, StrRiyo) Then
                                                StrRiyo_Cnt = StrRiyo_Cnt + 1
                                            Else
                                                MessageBox.Show(StrRiyo_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        RiyoTaiSyo = ""
                                    Case "巻冊記号"
                                        ' Text_WK_F4 also receives the 911A00 fixed-column value;
                                        ' this case overwrites it and clears it after storing.
                                        Text_WK_F4 = ChrChng(ChrChng(TestStr1, "／", ""), "/", " ")
                                        TstSV = StrConv(Text_WK_F4.ToString.Trim, vbNarrow)
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrKansatu_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, KANSA_ICH, StrKansatu) Then
                                                StrKansatu_Cnt = StrKansatu_Cnt + 1
                                            Else
                                                MessageBox.Show(StrKansatu_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F4 = ""
                                    Case "別置記号"
                                        If Not IsDBNull(TestStr1) Then
                                            ' The narrowed value goes into Text_WK_F1, which the
                                            ' 908A00 fixed-column read also fills.
                                            Text_WK_F1 = StrConv(ChrChng(TestStr1, "／", ""), vbNarrow)
                                        Else
                                            Text_WK_F1 = ""
                                        End If
                                        TstSV = ""
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrBetu_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, BET_ICH, StrBetu) Then
                                                StrBetu_Cnt = StrBetu_Cnt + 1
                                            Else
                                                MessageBox.Show(StrBetu_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""

                                    Case "図書記号"
                                        If Not IsDBNull(TestStr1) Then
                                            Text_WK_F3 = StrConv(ChrChng(TestStr1, "／", ""), vbNarrow)
                                        Else
                                            Text_WK_F3 = ""
                                        End If
                                        ' The book code is narrowed with "／" removed and stored;
                                        ' clearing Text_WK_F3 afterwards also discards any 910A00
                                        ' value read earlier.
                                        TstSV = Text_WK_F3.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrTosyo_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, TOSYO_ICH, StrTosyo) Then
                                                StrTosyo_Cnt = StrTosyo_Cnt + 1
                                            Else
                                                MessageBox.Show(StrTosyo_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F3 = ""
                                    Case "出版社"
                                        If Not IsDBNull(TestStr1) Then
                                            Text_WK_F9 = ChrChng(TestStr1, "／", "")
                                        Else
                                            Text_WK_F9 = ""
                                        End If
                                        ' The publisher keeps its full-width characters; only "／"
                                        ' is removed.
                                        TstSV = Text_WK_F9.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrSyupan_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, SYUP_ICH, StrSyupan) Then
                                                StrSyupan_Cnt = StrSyupan_Cnt + 1
                                            Else
                                                MessageBox.Show(StrSyupan_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F9 = ""
                                    Case "頁数"
                                        If Not IsDBNull(TestStr1) Then
                                            ' Brackets 〔 and 〕 are removed and any value
                                            ' mentioning 冊 is dropped entirely, so "〔32〕p" becomes
                                            ' "32p" while "2冊" stores nothing.
                                            Text_WK_F10 = TestStr1.Replace("〔", "").Replace("〕", "")
                                            If Text_WK_F10.Contains("冊") Then
                                                Text_WK_F10 = ""
                                            End If
                                        Else
                                            Text_WK_F10 = ""
                                        End If

                                        ' ChrChng removes "／" from the trimmed page count before
                                        ' the blank check.
                                        TstSV = ChrChng(Text_WK_F10.ToString.Trim, "／", "")
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrPage_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, PAGE_ICH, StrPage) Then
                                                StrPage_Cnt = StrPage_Cnt + 1
                                            Else
                                                MessageBox.Show(StrPage_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F10 = ""
                                    Case "版年"
                                        ' A bracketed year keeps the four characters after "〔". If
                                        ' the fourth of them is "‐" the year is incomplete and is
                                        ' emptied: "〔201‐〕" gives "201‐" and then nothing.
                                        If Mid(TestStr1, 1, 1) = "〔" Then
                                            TestStr1 = Mid(TestStr1, 2, 4)
                                            If Mid(TestStr1, 4, 1) = "‐" Then
                                                TestStr1 = ""
                                            End If
                                        End If

                                        ' Every non-digit is removed: "2019.5" becomes "20195". \d
                                        ' also matches full-width digits, which StrConv narrows on
                                        ' the next line.
                                        Dim NumOnly As New System.Text.RegularExpressions.Regex("[^\d]")
                                        TestStr1 = NumOnly.Replace(TestStr1, "")

                                        Text_WK_F5 = StrConv(ChrChng(TestStr1, "／", ""), vbNarrow)
                                        ' Only the first four digits are kept, so "20195" becomes
                                        ' "2019" and "19" stays "19".
                                        Text_WK_F5 = Mid(Text_WK_F5, 1, 4)

                                        TstSV = Text_WK_F5.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrHannen_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, HANNEN_ICH, StrHannen) Then
                                                StrHannen_Cnt = StrHannen_Cnt + 1
                                            Else
                                                MessageBox.Show(StrHannen_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F5 = ""
                                    Case "価格"
                                        Dim Scolen As String = Nothing
                                        Dim KSTR As String = Nothing
                                        Dim KSTStr As String = Nothing

                                        If Not IsDBNull(TestStr1) Then
                                            Scolen = StrConv(ChrChng(TestStr1, "／", ""), vbNarrow)
                                            ' Counts backslashes in the narrowed value;
                                            ' Regex.Escape turns the single backslash into a
                                            ' pattern that matches it literally.
                                            Dim pattern As String = System.Text.RegularExpressions.Regex.Escape("\")
                                            Dim count As Integer = System.Text.RegularExpressions.Regex.Matches(Scolen, pattern).Count

                                            ' More than one backslash leaves the price empty.
                                            If count > 1 Then
                                                TestStr1 = ""
                                            Else
                                                Scolen = StrConv(TestStr1, vbNarrow)
                                                ' Keeps only digits and dots: "\1,500" becomes
                                                ' "1500".
                                                KSTStr = System.Text.RegularExpressions.Regex.Replace(Scolen, "[^0-9.]", "")

                                                ' A value with no digits or dots, or one IsNumeric
                                                ' rejects such as "1.2.3", ends up empty.
                                                If KSTStr?.Trim = "" Then
                                                    TestStr1 = ""
                                                Else
                                                    '数値かどうか判定
                                                    If Not IsNumeric(KSTStr) Then
                                                        '数値でない場合処理
                                                        TestStr1 = ""
                                                    Else
                                                        ' Parsed with the invariant culture, so "." is
                                                        ' always the decimal point; the parsed number is
                                                        ' written back to TestStr1 as text, so "1500.0"
                                                        ' comes back as "1500".
                                                        If Double.TryParse(KSTStr, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, KSTR) Then
                                                            TestStr1 = KSTR
                                                        Else
                                                            TestStr1 = ""
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Else
                                            TestStr1 = ""
                                        End If
                                        Text_WK_F6 = StrConv(ChrChng(TestStr1, "／", ""), vbNarrow)
                                        TstSV = Text_WK_F6.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrKakaku_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, KAKAKU_ICH, StrKakaku) Then
                                                StrKakaku_Cnt = StrKakaku_Cnt + 1
                                            Else
                                                MessageBox.Show(StrKakaku_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F6 = ""
                                    Case "判型"
                                        Text_WK_F13 = StrConv(ChrChng(TestStr1, "ｐ", ""), vbNarrow)
                                        ' Size: ChrChng removes "ｐ" and the value is narrowed
                                        ' before the blank check.
                                        TstSV = Text_WK_F13.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrHankei_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, HANKEI_ICH, StrHankei) Then
                                                StrHankei_Cnt = StrHankei_Cnt + 1
                                            Else
                                                MessageBox.Show(StrHankei_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F13 = ""
                                    Case "付記事項"
                                        ' Supplementary notes: a blank value stays blank,
                                        ' otherwise "／" is removed.
                                        If TestStr1?.Trim = "" Then
                                            Text_WK_F15 = ""
                                        Else
                                            Text_WK_F15 = ChrChng(TestStr1, "／", "")
                                        End If
                                        TstSV = Text_WK_F15.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrFuki_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, FUKI_ICH, StrFuki) Then
                                                StrFuki_Cnt = StrFuki_Cnt + 1
                                            Else
                                                MessageBox.Show(StrFuki_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F15 = ""
                                    Case "分類記号"
                                        ' Values shorter than two characters after narrowing are
                                        ' taken as a medium code and go to the TAKEI list; longer
                                        ' ones are classification numbers cut to eight characters.
                                        ' "913.6" goes to 分類, "E" to 媒体.
                                        If Len(StrConv(TestStr1, vbNarrow)) < 2 Then
                                            Text_WK_F16 = StrConv(ChrChng(TestStr1, "／", ""), vbNarrow)
                                            ' A one-character value is stored against TAKEI_ICH
                                            ' and counted in StrBaitai_Cnt, so it surfaces as
                                            ' Text_WK_BaiTai at flush time.
                                            TstSV = Text_WK_F16.ToString.Trim
                                            If TstSV?.ToString.Trim <> "" Then
                                                StrBaitai_Tag = Strings.Left(Line, 6)
                                                If データのTag文言格納(TstSV, Line, TAKEI_ICH, StrBaitai) Then
                                                    StrBaitai_Cnt = StrBaitai_Cnt + 1
                                                Else
                                                    MessageBox.Show(StrBaitai_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                End If
                                            End If
                                            TstSV = ""
                                            Text_WK_F16 = ""
                                        Else
                                            Text_WK_F2 = Strings.Left(StrConv(ChrChng(TestStr1, "／", ""), vbNarrow), 8)

                                            ' Text_WK_F2 also receives the 909A00 fixed-column
                                            ' value; this branch overwrites it and clears it after
                                            ' storing.
                                            TstSV = Text_WK_F2.ToString.Trim
                                            If TstSV?.ToString.Trim <> "" Then
                                                StrBunrui_Tag = Strings.Left(Line, 6)
                                                If データのTag文言格納(TstSV, Line, BUNRUI_ICH, StrBunrui) Then
                                                    StrBunrui_Cnt = StrBunrui_Cnt + 1
                                                Else
                                                    MessageBox.Show(StrBunrui_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                End If
                                            End If
                                            TstSV = ""
                                            Text_WK_F2 = ""
                                        End If
                                    Case "TRCMARCNO"
                                        ' MARC number: ChrChng removes "／" and the result is
                                        ' narrowed.
                                        Text_WK_F7 = StrConv(ChrChng(TestStr1, "／", ""), vbNarrow)
                                        TstSV = Text_WK_F7.ToString.Trim
                                        If TstSV?.ToString.Trim <> "" Then
                                            StrMarcNo_Tag = Strings.Left(Line, 6)
                                            If データのTag文言格納(TstSV, Line, MARCNO_ICH, StrMarcNo) Then
                                                StrMarcNo_Cnt = StrMarcNo_Cnt + 1
                                            Else
                                                MessageBox.Show(StrMarcNo_Tag & "データのTag文言格納 失敗", "確認", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                        End If
                                        TstSV = ""
                                        Text_WK_F7 = ""
                                    Case Else
                                        ' Fields without a case keep the raw value in TstSV;
                                        ' nothing stores it.
                                        TstSV = TestStr1
                                End Select
                            End If
                            ' 391A00 lines, matched or not, are appended to Text_WK_F21 after a
                            ' full-width space, with the apostrophe and "?" substitutions used for
                            ' names.
                            If TstTag = "391A00" Then
                                Text_WK_F21 = Text_WK_F21 & "　" & Trim(ChrChng(ChrChng(TestStr1, "'", "’"), "?", "-"))
                                Text_WK_F21 = Trim(Text_WK_F21)
                            End If
                        End If
                    Else
                        ' ** header lines with "ML" in characters 4 and 5 raise TTYPE, to 2 the
                        ' first time and by one after that, which enables the fixed-column reads;
                        ' any other ** header counts toward Tag_Count.
                        If Mid(Line, 1, 2) = "**" Then
                            If Mid(Line, 4, 2) = "ML" Then
                                If TTYPE > 1 Then
                                    ' Each further ML header adds one, so two ML headers leave
                                    ' TTYPE at 3.
                                    TTYPE = TTYPE + 1
                                Else
                                    TTYPE = 2
                                End If
                            Else
                                Tag_Count = Tag_Count + 1
                                If Tag_Count = 2 Then
                                    If TTYPE > 2 Then
                                        ' On the second counted header TTYPE becomes 1000 if ML
                                        ' headers had pushed it above 2, otherwise 1.
                                        TTYPE = 1000
                                    Else
                                        TTYPE = 1
                                    End If
                                    If Len(NZC(Text_WK_F8, "")) = 0 Then
                                        ' Text_WK_F8 falls back to MaxTourokuNo when it is still
                                        ' empty at the second counted header, which lets the flush
                                        ' below run.
                                        Text_WK_F8 = MaxTourokuNo
                                    End If
                                End If
                            End If
                        End If
                        ' Every header line flushes and writes the current record once Text_WK_F8
                        ' holds a value; this is what ends one record and starts the next.
                        If Len(NZC(Text_WK_F8, "")) <> 0 Then
                            ' Builds Text_WK_GakSyuKnNm from the 学習件名 entries gathered for this
                            ' record.
                            If DB_cnt > 0 Then
                                Dim KenmeiList As New ArrayList
                                For i = 0 To aDataArray.Count - 1
                                    ' Entries without a delimiter give a single piece and are
                                    ' skipped here; the others become GakuSyuKenMeiTAG objects
                                    ' built from the three-digit sequence, the tag and the value.
                                    GakSplit = Split(aDataArray(i).ToString, Text_WK_Delimiter, -1, CompareMethod.Text)
                                    If UBound(GakSplit) = 0 Then
                                        Continue For
                                    End If
                                    ' Only the first three characters of the prefix, the sequence
                                    ' number, are passed on; the key number is dropped at this
                                    ' step.
                                    KenmeiList.Add(New GakuSyuKenMeiTAG(Mid(GakSplit(0), 1, 3), GakSplit(1), GakSplit(2)))
                                Next
                                Dim KeyDic As New Dictionary(Of String, List(Of String))
                                For Each KenmeiTag As GakuSyuKenMeiTAG In KenmeiList
                                    Dim KeyStr As String = KenmeiTag.KEY
                                    If Not KeyDic.ContainsKey(KeyStr) Then
                                        KeyDic(KeyStr) = New List(Of String)
                                    End If
                                    ' Groups each object's TAG under its KEY so a group can be
                                    ' checked for a page tag.
                                    KeyDic(KeyStr).Add(KenmeiTag.TAG)
                                Next
                                For Each KeyName As String In KeyDic.Keys
                                    SV_GAKU = KeyName
                                    For Each TagStr As String In KeyDic(KeyName)
                                        ' After this loop GakuText holds the last tag of the
                                        ' group, which the placeholder uses.
                                        GakuText = TagStr
                                        ' TagHit counts 641C00 and 642C00 among the tags it sees.
                                        If TagStr = "641C00" Or TagStr = "642C00" Then
                                            TagHit = TagHit + 1
                                        End If
                                    Next
                                    ' With no page tag seen, a placeholder entry is added so a
                                    ' page slot still appears in the output. Its tag is the first
                                    ' three characters of the last tag plus "C00": a last tag of
                                    ' 643A00 gives 643C00.
                                    If TagHit = 0 Then
                                        Dim KariNo As String = ""
                                        Dim KariTag As String = Mid(GakuText, 1, 3) & "C00"
                                        Dim KariCnt As Integer = 0
                                        ' KariNo is the tag's one-based position in _arr when it
                                        ' is listed there; otherwise 641C00 uses 003, 642C00 uses
                                        ' 006 and any other tag 099.
                                        If _arr.Contains(KariTag) Then
                                            For Each ArrTag As String In _arr
                                                KariCnt = KariCnt + 1
                                                If ArrTag = KariTag Then
                                                    KariNo = Strings.Right("000" & KariCnt.ToString, 3)
                                                    Exit For
                                                End If
                                            Next
                                        ElseIf KariTag = "641C00" Then
                                            KariNo = "003"
                                        ElseIf KariTag = "642C00" Then
                                            KariNo = "006"
                                        Else
                                            KariNo = "099"
                                        End If
                                        ' The placeholder prefix is the group key plus KariNo, and
                                        ' its value "仮のTAG" is turned into an empty page marker by
                                        ' the join step.
                                        aDataArray.Add(SV_GAKU & KariNo & Text_WK_Delimiter & KariTag & Text_WK_Delimiter & "仮のTAG")
                                    End If
                                Next
                                ' Sorting puts entries in sequence-then-position order, so each
                                ' sequence's pieces sit next to each other for joining.
                                aDataArray.Sort()
                                ' Join state is reset before the pass: SV_GAKU empty means the
                                ' first entry always starts a new sequence.
                                GakuText = ""
                                Text_WK_GakSyuKnNm = ""
                                SV_GAKU = ""
                                TagHit = 0
                                GakuText = ""
                                ' Each entry becomes a piece; an entry without a delimiter
                                ' contributes its whole string with spaces removed.
                                For i = 0 To aDataArray.Count - 1
                                    GakSplit = Split(aDataArray(i).ToString, Text_WK_Delimiter, -1, CompareMethod.Text)
                                    GakPiece = ""
                                    If UBound(GakSplit) = 0 Then
                                        GakPiece = aDataArray(i).ToString.Replace(" ", String.Empty)
                                    Else
                                        If GakSplit(1) = "641C00" Or GakSplit(1) = "642C00" Then
                                            ' Page tags give " ``" for the placeholder, "
                                            ' 全ﾍﾟｰｼﾞ``" for "0", or the pages with spaces turned
                                            ' into "/" plus "ﾍﾟｰｼﾞ``", so "12 15" gives "
                                            ' 12/15ﾍﾟｰｼﾞ``".
                                            PageStr = StrConv(GakSplit(2), vbNarrow).Trim
                                            If PageStr = "仮のTAG" Then
                                                GakPiece = Space(1) & "``"
                                            ElseIf PageStr = "0" Then
                                                GakPiece = Space(1) & "全ﾍﾟｰｼﾞ``"
                                            Else
                                                ' Other tags contribute their value unchanged.
                                                GakPiece = Space(1) & PageStr.Replace(" ", "/") & "ﾍﾟｰｼﾞ``"
                                            End If
                                        Else
                                            GakPiece = GakSplit(2)
                                        End If
                                    End If
                                    ' Pieces whose entries share the first three characters, the
                                    ' sequence, are joined with "``"; a new sequence starts after
                                    ' a single space. Pieces a and b under 001 and c under 002
                                    ' give "a``b c".
                                    If SV_GAKU = aDataArray(i).ToString.Substring(0, 3) Then
                                        If GakuText?.Trim = "" Then
                                            GakuText = GakPiece
                                        Else
                                            GakuText = GakuText & "``" & GakPiece
                                        End If
                                    Else
                                        If GakuText?.Trim = "" Then
                                            GakuText = GakPiece
                                        Else
                                            GakuText = GakuText & Space(1) & GakPiece
                                        End If
                                        ' The new sequence is remembered so the following pieces
                                        ' of the same sequence join with "``".
                                        SV_GAKU = aDataArray(i).ToString.Substring(0, 3)
                                    End If
                                Next
                                ' The joined text goes to Text_WK_GakSyuKnNm and the 学習件名 state is
                                ' cleared for the next record.
                                Text_WK_GakSyuKnNm = GakuText
                                DB_cnt = 0
                                Cr_N = ""
                                GakuText = ""
                                aDataArray.Clear()
                                GakPiece = ""
                            End If
                            ' Each field is joined by Tagデータの出力, using its overwrite flag from the
                            ' mapping. The result goes to the field's Text_WK_ variable only
                            ' when the record had values for it; when it had none, that
                            ' variable is not assigned here. The list and counter are then
                            ' cleared for the next record.
                            If StrMarcNo_Cnt > 0 Then
                                StrMarcNo_Out = ""
                                If Tagデータの出力(StrMarcNo, StrMarcNo_Out, MARCNO_OverWrite) Then
                                    Text_WK_TrcMarcNo = StrMarcNo_Out.Trim
                                End If
                            End If
                            ' The reset runs whether or not the field had values, so the list is
                            ' empty when the next record begins.
                            StrMarcNo_Cnt = 0
                            StrMarcNo_Tag = ""
                            StrMarcNo_Out = ""
                            StrMarcNo.Clear()
                            ' The medium list is joined with the TAKEI flag because its values
                            ' were stored against TAKEI_ICH.
                            If StrBaitai_Cnt > 0 Then
                                StrBaitai_Out = ""
                                If Tagデータの出力(StrBaitai, StrBaitai_Out, TAKEI_OverWrite) Then
                                    Text_WK_BaiTai = StrBaitai_Out.Trim
                                End If
                            End If
                            StrBaitai_Cnt = 0
                            StrBaitai_Tag = ""
                            StrBaitai_Out = ""
                            StrBaitai.Clear()
                            If StrBunrui_Cnt > 0 Then
                                StrBunrui_Out = ""
                                If Tagデータの出力(StrBunrui, StrBunrui_Out, BUNRUI_OverWrite) Then
                                    Text_WK_BunRui = StrBunrui_Out.Trim
                                End If
                            End If
                            StrBunrui_Cnt = 0
                            StrBunrui_Tag = ""
                            StrBunrui_Out = ""
                            StrBunrui.Clear()
                            If StrFuki_Cnt > 0 Then
                                StrFuki_Out = ""
                                If Tagデータの出力(StrFuki, StrFuki_Out, FUKI_OverWrite) Then
                                    Text_WK_FukiJiko = StrFuki_Out.Trim
                                End If
                            End If
                            StrFuki_Cnt = 0
                            StrFuki_Tag = ""
                            StrFuki_Out = ""
                            StrFuki.Clear()
                            If StrHankei_Cnt > 0 Then
                                StrHankei_Out = ""
                                If Tagデータの出力(StrHankei, StrHankei_Out, HANKEI_OverWrite) Then
                                    Text_WK_HanGata = StrHankei_Out.Trim
                                End If
                            End If
                            StrHankei_Cnt = 0
                            StrHankei_Tag = ""
                            StrHankei_Out = ""
                            StrHankei.Clear()
                            If StrKakaku_Cnt > 0 Then
                                StrKakaku_Out = ""
                                If Tagデータの出力(StrKakaku, StrKakaku_Out, KAKAKU_OverWrite) Then
                                    ' Only the first space-separated price is kept: a joined "1500
                                    ' 1800" becomes "1500".
                                    Dim KakakuSplit() As String = Split(StrKakaku_Out.Trim, " ", -1, CompareMethod.Text)
                                    If UBound(KakakuSplit) = 0 Then
                                        Text_WK_Kakaku = StrKakaku_Out.Trim
                                    Else
                                        Text_WK_Kakaku = KakakuSplit(0).Trim
                                    End If
                                End If
                            End If
                            StrKakaku_Cnt = 0
                            StrKakaku_Tag = ""
                            StrKakaku_Out = ""
                            StrKakaku.Clear()
                            If StrHannen_Cnt > 0 Then
                                StrHannen_Out = ""
                                If Tagデータの出力(StrHannen, StrHannen_Out, HANNEN_OverWrite) Then
                                    Text_WK_HanNen = StrHannen_Out.Trim
                                End If
                            End If
                            StrHannen_Cnt = 0
                            StrHannen_Tag = ""
                            StrHannen_Out = ""
                            StrHannen.Clear()
                            If StrPage_Cnt > 0 Then
                                StrPage_Out = ""
                                If Tagデータの出力(StrPage, StrPage_Out, PAGE_OverWrite) Then
                                    Text_WK_PageSuu = StrPage_Out.Trim
                                End If
                            End If
                            StrPage_Cnt = 0
                            StrPage_Tag = ""
                            StrPage_Out = ""
                            StrPage.Clear()
                            If StrSyupan_Cnt > 0 Then
                                StrSyupan_Out = ""
                                If Tagデータの出力(StrSyupan, StrSyupan_Out, SYUP_OverWrite) Then
                                    Text_WK_ShuPanSya = StrSyupan_Out.Trim
                                End If
                            End If
                            StrSyupan_Cnt = 0
                            StrSyupan_Tag = ""
                            StrSyupan_Out = ""
                            StrSyupan.Clear()
                            If StrTosyo_Cnt > 0 Then
                                StrTosyo_Out = ""
                                If Tagデータの出力(StrTosyo, StrTosyo_Out, TOSYO_OverWrite) Then
                                    Text_WK_ToshoKigo = StrTosyo_Out.Trim
                                End If
                            End If
                            StrTosyo_Cnt = 0
                            StrTosyo_Tag = ""
                            StrTosyo_Out = ""
                            StrTosyo.Clear()
                            If StrBetu_Cnt > 0 Then
                                StrBetu_Out = ""
                                If Tagデータの出力(StrBetu, StrBetu_Out, BET_OverWrite) Then
                                    Text_WK_BeTsuOki = StrBetu_Out.Trim
                                End If
                            End If
                            StrBetu_Cnt = 0
                            StrBetu_Tag = ""
                            StrBetu_Out = ""
                            StrBetu.Clear()
                            If StrKansatu_Cnt > 0 Then
                                StrKansatu_Out = ""
                                If Tagデータの出力(StrKansatu, StrKansatu_Out, KANSA_OverWrite) Then
                                    Text_WK_KanSatu = StrKansatu_Out.Trim
                                End If
                            End If
                            StrKansatu_Cnt = 0
                            StrKansatu_Tag = ""
                            StrKansatu_Out = ""
                            StrKansatu.Clear()
                            If StrRiyo_Cnt > 0 Then
                                StrRiyo_Out = ""
                                If Tagデータの出力(StrRiyo, StrRiyo_Out, RIYO_OverWrite) Then
                                    ' 利用対象 codes are expanded to names: each code in TRC_CD,
                                    ' longest first, is replaced by its name and a space, then the
                                    ' result is trimmed. With codes AB and A mapped to N1 and N2,
                                    ' "AB A" becomes "N1  N2".
                                    If UBound(TRC_CD) <> 0 Then
                                        Dim RiyoWk As String = StrRiyo_Out
                                        For i = 0 To UBound(TRC_CD) - 1
                                            RiyoWk = Replace(RiyoWk, TRC_CD(i).Cd, TRC_CD(i).Nm & Space(1))
                                        Next
                                        StrRiyo_Out = Trim(RiyoWk)
                                    End If
                                    Text_WK_RiyoTaiSyo = StrRiyo_Out.Trim
                                End If
                            End If
                            StrRiyo_Cnt = 0
                            StrRiyo_Tag = ""
                            StrRiyo_Out = ""
                            StrRiyo.Clear()
                            ' The 件名 reset sits inside the count check, unlike the fields around
                            ' it.
                            If StrKenmei_Cnt > 0 Then
                                StrKenmei_Out = ""
                                If Tagデータの出力(StrKenmei, StrKenmei_Out, KENM_OverWrite) Then
                                    Text_WK_Kenmei = StrKenmei_Out.Trim
                                End If
                                StrKenmei_Cnt = 0
                                StrKenmei_Tag = ""
                                StrKenmei_Out = ""
                                StrKenmei.Clear()
                            End If
                            If StrFkSyomeiKana_Cnt > 0 Then
                                StrFkSyomeiKana_Out = ""
                                If Tagデータの出力(StrFkSyomeiKana, StrFkSyomeiKana_Out, FKSYOKANA_OverWrite) Then
                                    ' Kana results are narrowed once more after joining, so values
                                    ' from separate lines end up uniformly half-width.
                                    Text_WK_FkSyomeiKn = StrConv(StrFkSyomeiKana_Out.Trim, vbNarrow)
                                End If
                            End If
                            StrFkSyomeiKana_Cnt = 0
                            StrFkSyomeiKana_Tag = ""
                            StrFkSyomeiKana_Out = ""
                            StrFkSyomeiKana.Clear()
                            If StrFkSyomei_Cnt > 0 Then
                                StrFkSyomei_Out = ""
                                If Tagデータの出力(StrFkSyomei, StrFkSyomei_Out, FKSYO_OverWrite) Then
                                    Text_WK_FkSyomei = StrFkSyomei_Out.Trim
                                End If
                            End If
                            StrFkSyomei_Cnt = 0
                            StrFkSyomei_Tag = ""
                            StrFkSyomei_Out = ""
                            StrFkSyomei.Clear()
                            If StrSyomeiKana_Cnt > 0 Then
                                StrSyomeiKana_Out = ""
                                If Tagデータの出力(StrSyomeiKana, StrSyomeiKana_Out, SYOMEIKANA_OverWrite) Then
                                    Text_WK_SyomeiKn = StrConv(StrSyomeiKana_Out.Trim, vbNarrow)
                                End If
                            End If
                            StrSyomeiKana_Cnt = 0
                            StrSyomeiKana_Tag = ""
                            StrSyomeiKana_Out = ""
                            StrSyomeiKana.Clear()
                            ' The title is joined with SYOMEI_OverWrite; its values were stored
                            ' against SYOMEI_ICH.
                            If StrSyomei_Cnt > 0 Then
                                StrSyomei_Out = ""
                                If Tagデータの出力(StrSyomei, StrSyomei_Out, SYOMEI_OverWrite) Then
                                    Text_WK_Syomei = StrSyomei_Out.Trim
                                End If
                            End If
                            StrSyomei_Cnt = 0
                            StrSyomei_Tag = ""
                            StrSyomei_Out = ""
                            StrSyomei.Clear()
                            If StrTyosyaKana_Cnt > 0 Then
                                StrTyosyaKana_Out = ""
                                If Tagデータの出力(StrTyosyaKana, StrTyosyaKana_Out, TYOSYAKANA_OverWrite) Then
                                    Text_WK_TyosyameiKn = StrConv(StrTyosyaKana_Out.Trim, vbNarrow)
                                End If
                            End If
                            StrTyosyaKana_Cnt = 0
                            StrTyosyaKana_Tag = ""
                            StrTyosyaKana_Out = ""
                            StrTyosyaKana.Clear()
                            ' The author name is joined with TYOSYA_OverWrite; its values were
                            ' stored against TYOSYA_ICH.
                            If StrTyosya_Cnt > 0 Then
                                StrTyosya_Out = ""
                                If Tagデータの出力(StrTyosya, StrTyosya_Out, TYOSYA_OverWrite) Then
                                    Text_WK_Tyosyamei = StrTyosya_Out.Trim
                                End If
                            End If
                            StrTyosya_Cnt = 0
                            StrTyosya_Tag = ""
                            StrTyosya_Out = ""
                            StrTyosya.Clear()
                            If StrSosyo_Cnt > 0 Then
                                StrSosyo_Out = ""
                                If Tagデータの出力(StrSosyo, StrSosyo_Out, SOSYO_OverWrite) Then
                                    Text_WK_Sosyomei = StrSosyo_Out.Trim
                                End If
                            End If
                            StrSosyo_Cnt = 0
                            StrSosyo_Tag = ""
                            StrSosyo_Out = ""
                            StrSosyo.Clear()
                            If StrSosyoKana_Cnt > 0 Then
                                StrSosyoKana_Out = ""
                                If Tagデータの出力(StrSosyoKana, StrSosyoKana_Out, SOSYOKANA_OverWrite) Then
                                    Text_WK_SosyomeiKn = StrConv(StrSosyoKana_Out.Trim, vbNarrow)
                                End If
                            End If
                            StrSosyoKana_Cnt = 0
                            StrSosyoKana_Tag = ""
                            StrSosyoKana_Out = ""
                            StrSosyoKana.Clear()
                            If StrNaiyou_Cnt > 0 Then
                                StrNaiyou_Out = ""
                                If Tagデータの出力(StrNaiyou, StrNaiyou_Out, NAIYOU_OverWrite) Then
                                    Text_WK_Naiyo = StrNaiyou_Out.Trim
                                End If
                            End If
                            StrNaiyou_Cnt = 0
                            StrNaiyou_Tag = ""
                            StrNaiyou_Out = ""
                            StrNaiyou.Clear()
                            If StrCyuki_Cnt > 0 Then
                                StrCyuki_Out = ""
                                If Tagデータの出力(StrCyuki, StrCyuki_Out, CYUKI_OverWrite) Then
                                    Text_WK_TyuuKi = StrCyuki_Out.Trim
                                End If
                            End If
                            StrCyuki_Cnt = 0
                            StrCyuki_Tag = ""
                            StrCyuki_Out = ""
                            StrCyuki.Clear()
                            If StrISBN_Cnt > 0 Then
                                StrISBN_Out = ""
                                If Tagデータの出力(StrISBN, StrISBN_Out, ISBN_OverWrite) Then
                                    Text_WK_ISBN = StrISBN_Out.Trim
                                End If
                            End If
                            StrISBN_Cnt = 0
                            StrISBN_Tag = ""
                            StrISBN_Out = ""
                            StrISBN.Clear()
                            ' JPTR counts this record, and INsert_Book is called only after every
                            ' Text_WK_ value for the record has been set above.
                            JPTR = JPTR + 1
                            INsert_Book()
                        End If
                    End If
                Loop
                ' The copy is closed before the final flush; nothing more is read from it.
                FileClose(filNumb)
                ' A file whose headers never set Text_WK_F8 still gets MaxTourokuNo here, so the
                ' last record can be written.
                If Len(NZC(Text_WK_F8, "")) = 0 Then
                    Text_WK_F8 = MaxTourokuNo
                End If
                ' The last record has no following header to trigger its flush, so it is flushed
                ' here; this runs only while Wright_cnt is 0.
                If Len(NZC(Text_WK_F8, "")) <> 0 And Wright_cnt = 0 Then
                    If DB_cnt > 0 Then
                        ' The 学習件名 assembly from the loop is repeated for the last record.
                        Dim KenmeiList As New ArrayList
                        For i = 0 To aDataArray.Count - 1
                            GakSplit = Split(aDataArray(i).ToString, Text_WK_Delimiter, -1, CompareMethod.Text)
                            If UBound(GakSplit) = 0 Then
                                Continue For
                            End If
                            KenmeiList.Add(New GakuSyuKenMeiTAG(Mid(GakSplit(0), 1, 3), GakSplit(1), GakSplit(2)))
                        Next
                        Dim KeyDic As New Dictionary(Of String, List(Of String))
                        For Each KenmeiTag As GakuSyuKenMeiTAG In KenmeiList
                            Dim KeyStr As String = KenmeiTag.KEY
                            If Not KeyDic.ContainsKey(KeyStr) Then
                                KeyDic(KeyStr) = New List(Of String)
                            End If
                            KeyDic(KeyStr).Add(KenmeiTag.TAG)
                        Next
                        For Each KeyName As String In KeyDic.Keys
                            SV_GAKU = KeyName
                            For Each TagStr As String In KeyDic(KeyName)
                                GakuText = TagStr
                                If TagStr = "641C00" Or TagStr = "642C00" Then
                                    TagHit = TagHit + 1
                                End If
                            Next
                            If TagHit = 0 Then
                                Dim KariNo As String = ""
                                Dim KariTag As String = Mid(GakuText, 1, 3) & "C00"
                                Dim KariCnt As Integer = 0
                                If _arr.Contains(KariTag) Then
                                    For Each ArrTag As String In _arr
                                        KariCnt = KariCnt + 1
                                        If ArrTag = KariTag Then
                                            KariNo = Strings.Right("000" & KariCnt.ToString, 3)
                                            Exit For
                                        End If
                                    Next
                                ElseIf KariTag = "641C00" Then
                                    KariNo = "003"
                                ElseIf KariTag = "642C00" Then
                                    KariNo = "006"
                                Else
                                    KariNo = "099"
                                End If
                                aDataArray.Add(SV_GAKU & KariNo & Text_WK_Delimiter & KariTag & Text_WK_Delimiter & "仮のTAG")
                            End If
                        Next
                        ' Sorting again groups the last record's entries by sequence before
                        ' joining.
                        aDataArray.Sort()
                        GakuText = ""
                        Text_WK_GakSyuKnNm = ""
                        SV_GAKU = ""
                        For i = 0 To aDataArray.Count - 1
                            GakSplit = Split(aDataArray(i).ToString, Text_WK_Delimiter, -1, CompareMethod.Text)
                            If UBound(GakSplit) = 0 Then
                                GakPiece = aDataArray(i).ToString.Replace(" ", String.Empty)
                            Else
                                If GakSplit(1) = "641C00" Or GakSplit(1) = "642C00" Then
                                    PageStr = StrConv(GakSplit(2), vbNarrow).Trim
                                    If PageStr = "仮のTAG" Then
                                        GakPiece = Space(1) & "``"
                                    ElseIf PageStr = "0" Then
                                        GakPiece = Space(1) & "全ﾍﾟｰｼﾞ``"
                                    Else
                                        GakPiece = Space(1) & PageStr.Replace(" ", "/") & "ﾍﾟｰｼﾞ``"
                                    End If
                                Else
                                    GakPiece = GakSplit(2)
                                End If
                            End If
                            If SV_GAKU = aDataArray(i).ToString.Substring(0, 3) Then
                                If GakuText?.Trim = "" Then
                                    GakuText = GakPiece
                                Else
                                    GakuText = GakuText & "``" & GakPiece
                                End If
                            Else
                                If GakuText?.Trim = "" Then
                                    GakuText = GakPiece
                                Else
                                    GakuText = GakuText & Space(1) & GakPiece
                                End If
                                SV_GAKU = aDataArray(i).ToString.Substring(0, 3)
                            End If
                        Next
                        Text_WK_GakSyuKnNm = GakuText
                        DB_cnt = 0
                        Cr_N = ""
                        GakuText = ""
                        aDataArray.Clear()
                        GakPiece = ""
                    End If
                    ' Field flushes for the last record follow the same order and joining rules as
                    ' inside the loop.
                    If StrMarcNo_Cnt > 0 Then
                        StrMarcNo_Out = ""
                        If Tagデータの出力(StrMarcNo, StrMarcNo_Out, MARCNO_OverWrite) Then
                            Text_WK_TrcMarcNo = StrMarcNo_Out.Trim
                        End If
                    End If
                    StrMarcNo_Cnt = 0
                    StrMarcNo_Tag = ""
                    StrMarcNo_Out = ""
                    StrMarcNo.Clear()
                    If StrBaitai_Cnt > 0 Then
                        StrBaitai_Out = ""
                        If Tagデータの出力(StrBaitai, StrBaitai_Out, TAKEI_OverWrite) Then
                            Text_WK_BaiTai = StrBaitai_Out.Trim
                        End If
                    End If
                    StrBaitai_Cnt = 0
                    StrBaitai_Tag = ""
                    StrBaitai_Out = ""
                    StrBaitai.Clear()
                    If StrBunrui_Cnt > 0 Then
                        StrBunrui_Out = ""
                        If Tagデータの出力(StrBunrui, StrBunrui_Out, BUNRUI_OverWrite) Then
                            Text_WK_BunRui = StrBunrui_Out.Trim
                        End If
                    End If
                    StrBunrui_Cnt = 0
                    StrBunrui_Tag = ""
                    StrBunrui_Out = ""
                    StrBunrui.Clear()
                    If StrFuki_Cnt > 0 Then
                        StrFuki_Out = ""
                        If Tagデータの出力(StrFuki, StrFuki_Out, FUKI_OverWrite) Then
                            Text_WK_FukiJiko = StrFuki_Out.Trim
                        End If
                    End If
                    StrFuki_Cnt = 0
                    StrFuki_Tag = ""
                    StrFuki_Out = ""
                    StrFuki.Clear()
                    If StrHankei_Cnt > 0 Then
                        StrHankei_Out = ""
                        If Tagデータの出力(StrHankei, StrHankei_Out, HANKEI_OverWrite) Then
                            Text_WK_HanGata = StrHankei_Out.Trim
                        End If
                    End If
                    StrHankei_Cnt = 0
                    StrHankei_Tag = ""
                    StrHankei_Out = ""
                    StrHankei.Clear()
                    If StrKakaku_Cnt > 0 Then
                        StrKakaku_Out = ""
                        If Tagデータの出力(StrKakaku, StrKakaku_Out, KAKAKU_OverWrite) Then
                            ' The price again keeps only its first space-separated value.
                            Dim KakakuSplit() As String = Split(StrKakaku_Out.Trim, " ", -1, CompareMethod.Text)
                            If UBound(KakakuSplit) = 0 Then
                                Text_WK_Kakaku = StrKakaku_Out.Trim
                            Else
                                Text_WK_Kakaku = KakakuSplit(0).Trim
                            End If
                        End If
                    End If
                    StrKakaku_Cnt = 0
                    StrKakaku_Tag = ""
                    StrKakaku_Out = ""
                    StrKakaku.Clear()
                    If StrHannen_Cnt > 0 Then
                        StrHannen_Out = ""
                        If Tagデータの出力(StrHannen, StrHannen_Out, HANNEN_OverWrite) Then
                            Text_WK_HanNen = StrHannen_Out.Trim
                        End If
                    End If
                    StrHannen_Cnt = 0
                    StrHannen_Tag = ""
                    StrHannen_Out = ""
                    StrHannen.Clear()
                    If StrPage_Cnt > 0 Then
                        StrPage_Out = ""
                        If Tagデータの出力(StrPage, StrPage_Out, PAGE_OverWrite) Then
                            Text_WK_PageSuu = StrPage_Out.Trim
                        End If
                    End If
                    StrPage_Cnt = 0
                    StrPage_Tag = ""
                    StrPage_Out = ""
                    StrPage.Clear()
                    If StrSyupan_Cnt > 0 Then
                        StrSyupan_Out = ""
                        If Tagデータの出力(StrSyupan, StrSyupan_Out, SYUP_OverWrite) Then
                            Text_WK_ShuPanSya = StrSyupan_Out.Trim
                        End If
                    End If
                    StrSyupan_Cnt = 0
                    StrSyupan_Tag = ""
                    StrSyupan_Out = ""
                    StrSyupan.Clear()
                    If StrTosyo_Cnt > 0 Then
                        StrTosyo_Out = ""
                        If Tagデータの出力(StrTosyo, StrTosyo_Out, TOSYO_OverWrite) Then
                            Text_WK_ToshoKigo = StrTosyo_Out.Trim
                        End If
                    End If
                    StrTosyo_Cnt = 0
                    StrTosyo_Tag = ""
                    StrTosyo_Out = ""
                    StrTosyo.Clear()
                    If StrBetu_Cnt > 0 Then
                        StrBetu_Out = ""
                        If Tagデータの出力(StrBetu, StrBetu_Out, BET_OverWrite) Then
                            Text_WK_BeTsuOki = StrBetu_Out.Trim
                        End If
                    End If
                    StrBetu_Cnt = 0
                    StrBetu_Tag = ""
                    StrBetu_Out = ""
                    StrBetu.Clear()
                    If StrKansatu_Cnt > 0 Then
                        StrKansatu_Out = ""
                        If Tagデータの出力(StrKansatu, StrKansatu_Out, KANSA_OverWrite) Then
                            Text_WK_KanSatu = StrKansatu_Out.Trim
                        End If
                    End If
                    StrKansatu_Cnt = 0
                    StrKansatu_Tag = ""
                    StrKansatu_Out = ""
                    StrKansatu.Clear()
                    If StrRiyo_Cnt > 0 Then
                        StrRiyo_Out = ""
                        If Tagデータの出力(StrRiyo, StrRiyo_Out, RIYO_OverWrite) Then
                            ' Expansion of 利用対象 codes uses the same longest-first TRC_CD table as
                            ' inside the loop.
                            If UBound(TRC_CD) <> 0 Then
                                Dim RiyoWk As String = StrRiyo_Out
                                For i = 0 To UBound(TRC_CD) - 1
                                    RiyoWk = Replace(RiyoWk, TRC_CD(i).Cd, TRC_CD(i).Nm & Space(1))
                                Next
                                StrRiyo_Out = Trim(RiyoWk)
                            End If
                            Text_WK_RiyoTaiSyo = StrRiyo_Out.Trim
                        End If
                    End If
                    StrRiyo_Cnt = 0
                    StrRiyo_Tag = ""
                    StrRiyo_Out = ""
                    StrRiyo.Clear()
                    ' In this final block 件名, 叢書名等, 内容紹介, 注記 and ISBN reset only inside their
                    ' count checks.
                    If StrKenmei_Cnt > 0 Then
                        StrKenmei_Out = ""
                        If Tagデータの出力(StrKenmei, StrKenmei_Out, KENM_OverWrite) Then
                            Text_WK_Kenmei = StrKenmei_Out.Trim
                        End If
                        StrKenmei_Cnt = 0
                        StrKenmei_Tag = ""
                        StrKenmei_Out = ""
                        StrKenmei.Clear()
                    End If
                    If StrFkSyomeiKana_Cnt > 0 Then
                        StrFkSyomeiKana_Out = ""
                        If Tagデータの出力(StrFkSyomeiKana, StrFkSyomeiKana_Out, FKSYOKANA_OverWrite) Then
                            Text_WK_FkSyomeiKn = StrConv(StrFkSyomeiKana_Out.Trim, vbNarrow)
                        End If
                    End If
                    StrFkSyomeiKana_Cnt = 0
                    StrFkSyomeiKana_Tag = ""
                    StrFkSyomeiKana_Out = ""
                    StrFkSyomeiKana.Clear()
                    If StrFkSyomei_Cnt > 0 Then
                        StrFkSyomei_Out = ""
                        If Tagデータの出力(StrFkSyomei, StrFkSyomei_Out, FKSYO_OverWrite) Then
                            Text_WK_FkSyomei = StrFkSyomei_Out.Trim
                        End If
                    End If
                    StrFkSyomei_Cnt = 0
                    StrFkSyomei_Tag = ""
                    StrFkSyomei_Out = ""
                    StrFkSyomei.Clear()
                    If StrSyomeiKana_Cnt > 0 Then
                        StrSyomeiKana_Out = ""
                        If Tagデータの出力(StrSyomeiKana, StrSyomeiKana_Out, SYOMEIKANA_OverWrite) Then
                            Text_WK_SyomeiKn = StrConv(StrSyomeiKana_Out.Trim, vbNarrow)
                        End If
                    End If
                    StrSyomeiKana_Cnt = 0
                    StrSyomeiKana_Tag = ""
                    StrSyomeiKana_Out = ""
                    StrSyomeiKana.Clear()
                    If StrSyomei_Cnt > 0 Then
                        StrSyomei_Out = ""
                        If Tagデータの出力(StrSyomei, StrSyomei_Out, SYOMEI_OverWrite) Then
                            Text_WK_Syomei = StrSyomei_Out.Trim
                        End If
                    End If
                    StrSyomei_Cnt = 0
                    StrSyomei_Tag = ""
                    StrSyomei_Out = ""
                    StrSyomei.Clear()
                    If StrTyosyaKana_Cnt > 0 Then
                        StrTyosyaKana_Out = ""
                        If Tagデータの出力(StrTyosyaKana, StrTyosyaKana_Out, TYOSYAKANA_OverWrite) Then
                            Text_WK_TyosyameiKn = StrConv(StrTyosyaKana_Out.Trim, vbNarrow)
                        End If
                    End If
                    StrTyosyaKana_Cnt = 0
                    StrTyosyaKana_Tag = ""
                    StrTyosyaKana_Out = ""
                    StrTyosyaKana.Clear()
                    If StrTyosya_Cnt > 0 Then
                        StrTyosya_Out = ""
                        If Tagデータの出力(StrTyosya, StrTyosya_Out, TYOSYA_OverWrite) Then
                            Text_WK_Tyosyamei = StrTyosya_Out.Trim
                        End If
                    End If
                    StrTyosya_Cnt = 0
                    StrTyosya_Tag = ""
                    StrTyosya_Out = ""
                    StrTyosya.Clear()
                    If StrSosyo_Cnt > 0 Then
                        If StrSosyo_Cnt > 0 Then
                            StrSosyo_Out = ""
                            If Tagデータの出力(StrSosyo, StrSosyo_Out, SOSYO_OverWrite) Then
                                Text_WK_Sosyomei = StrSosyo_Out.Trim
                            End If
                        End If
                        StrSosyo_Cnt = 0
                        StrSosyo_Tag = ""
                        StrSosyo_Out = ""
                        StrSosyo.Clear()
                    End If
                    If StrSosyoKana_Cnt > 0 Then
                        StrSosyoKana_Out = ""
                        If Tagデータの出力(StrSosyoKana, StrSosyoKana_Out, SOSYOKANA_OverWrite) Then
                            Text_WK_SosyomeiKn = StrConv(StrSosyoKana_Out.Trim, vbNarrow)
                        End If
                    End If
                    StrSosyoKana_Cnt = 0
                    StrSosyoKana_Tag = ""
                    StrSosyoKana_Out = ""
                    StrSosyoKana.Clear()
                    If StrNaiyou_Cnt > 0 Then
                        If StrNaiyou_Cnt > 0 Then
                            StrNaiyou_Out = ""
                            If Tagデータの出力(StrNaiyou, StrNaiyou_Out, NAIYOU_OverWrite) Then
                                Text_WK_Naiyo = StrNaiyou_Out.Trim
                            End If
                        End If
                        StrNaiyou_Cnt = 0
                        StrNaiyou_Tag = ""
                        StrNaiyou_Out = ""
                        StrNaiyou.Clear()
                    End If
                    If StrCyuki_Cnt > 0 Then
                        StrCyuki_Out = ""
                        If Tagデータの出力(StrCyuki, StrCyuki_Out, CYUKI_OverWrite) Then
                            Text_WK_TyuuKi = StrCyuki_Out.Trim
                        End If
                        StrCyuki_Cnt = 0
                        StrCyuki_Tag = ""
                        StrCyuki_Out = ""
                        StrCyuki.Clear()
                    End If
                    If StrISBN_Cnt > 0 Then
                        StrISBN_Out = ""
                        If Tagデータの出力(StrISBN, StrISBN_Out, ISBN_OverWrite) Then
                            Text_WK_ISBN = StrISBN_Out.Trim
                        End If
                        StrISBN_Cnt = 0
                        StrISBN_Tag = ""
                        StrISBN_Out = ""
                        StrISBN.Clear()
                    End If
                    ' The last record is counted and handed to INsert_Book.
                    JPTR = JPTR + 1
                    INsert_Book()
                End If
                FileClose(filNumb)
            End If
        End If
        ' This also runs when Dir found no file, so the list is rebuilt and the completion
        ' message shown in that case too.
        Try
            ' The book list is rebuilt from the database; when tblDate ends up with no rows,
            ' CreateDG_MeiboList2 is tried instead.
            CreateDG_MeiboList()
            If tblDate.Rows.Count = 0 Then
                CreateDG_MeiboList2()
            End If

            Me.Refresh()
            Me.Cursor = Cursors.Arrow
            StatusBar1.Text = ""
            StatusBar1.Refresh()

            ' The completion message is shown whether or not any record was written.
            MessageBox.Show("TRCDデータ取込みを終了しました。", "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            StatusBar1.Text = ""
            StatusBar1.Refresh()
            ' On a failure while rebuilding the list, the status bar is cleared and the file
            ' number closed before the warning is shown.
            FileClose(filNumb)
            MessageBox.Show("TRCDデータ取込み異常終了しました。", "TRCD", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub
End Class
