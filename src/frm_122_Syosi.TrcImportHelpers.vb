' Reads TRC tag data into bibliographic text and prepares new book rows for this form. The MARC
' import button sends work to the TRC or NAC import routine. Three helpers work in sequence:
' 台帳のTRCDTag格納 turns a priority setting into a tag list, データのTag文言格納 uses that list to prefix each
' data line with a key and priority, and Tagデータの出力 sorts those records and joins their text.
' CReateID and CReateNo compute the next free key as max + 1, sharing the class-level connection,
' command and reader, each opening and closing them within one call. INsert_Book passes the
' Text_WK_ work fields to Syousai_Insert and then clears them for the next record.
Imports System.Net.Mail
Imports VBReport7.Report
Imports System.IO.Ports
Imports VBReport7.Viewer


Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a 10-character ISBN into an ISBN-13 by prefixing 978, keeping the first 12 characters
    ''' and appending a newly computed check digit, so the old ISBN-10 check character (even an X)
    ''' is never read. If Moto has fewer than 9 characters, Substring throws, and a non-digit among
    ''' the first 9 makes CInt throw; neither is caught here.
    ''' </summary>
    Private Function ISBN_13(ByVal Moto As String) As String


        Moto = "978" & Moto

        Dim Tmp1 As Integer
        Tmp1 = CInt(Moto.Substring(0, 1))
        Dim Tmp2 As Integer
        Tmp2 = CInt(Moto.Substring(1, 1))
        Dim Tmp3 As Integer
        Tmp3 = CInt(Moto.Substring(2, 1))
        Dim Tmp4 As Integer
        Tmp4 = CInt(Moto.Substring(3, 1))
        Dim Tmp5 As Integer
        Tmp5 = CInt(Moto.Substring(4, 1))
        Dim Tmp6 As Integer
        Tmp6 = CInt(Moto.Substring(5, 1))
        Dim Tmp7 As Integer
        Tmp7 = CInt(Moto.Substring(6, 1))
        Dim Tmp8 As Integer
        Tmp8 = CInt(Moto.Substring(7, 1))
        Dim Tmp9 As Integer
        Tmp9 = CInt(Moto.Substring(8, 1))
        Dim Tmp10 As Integer
        Tmp10 = CInt(Moto.Substring(9, 1))
        Dim Tmp11 As Integer
        Tmp11 = CInt(Moto.Substring(10, 1))
        Dim Tmp12 As Integer
        Tmp12 = CInt(Moto.Substring(11, 1))

        Dim buff1, buff2 As Integer

        ' Odd positions carry weight 1 and even positions weight 3. Example: Moto 4100000000
        ' becomes 9784100000000, with odd digits 9+8+1+0+0+0 = 18 and even digits (7+4+0+0+0+0)×3
        ' = 33, total 51.
        buff1 = Tmp1 + Tmp3 + Tmp5 + Tmp7 + Tmp9 + Tmp11
        buff1 = buff1 * 1

        buff2 = Tmp2 + Tmp4 + Tmp6 + Tmp8 + Tmp10 + Tmp12
        buff2 = buff2 * 3

        Dim TmpDig As String
        TmpDig = ""

        Dim buff As String
        buff = CStr(buff1 + buff2)

        ' Only the last digit of the sum is kept, so 51 gives 1.
        Select Case buff.Length
            Case 1
                TmpDig = buff
            Case 2
                TmpDig = buff.Substring(1, 1)
            Case 3
                TmpDig = buff.Substring(2, 1)
            Case 4
                TmpDig = buff.Substring(3, 1)
            Case 5
                TmpDig = buff.Substring(4, 1)
        End Select

        ' The check digit is 10 minus that digit, but 0 stays 0 so the result stays one digit; 51
        ' gives 10 - 1 = 9, and the example returns 9784100000009.
        If Not TmpDig = 0 Then
            TmpDig = 10 - CDbl(TmpDig)
        Else
            TmpDig = "0"
        End If

        Dim KANI As String = Moto.Substring(0, 3)

        Dim HATUHAN_KANRI_ID As String = Moto.Substring(3, 1)
        Dim CODE As String = Moto.Substring(4, 6)

        Dim KARI_NO As String = Moto.Substring(10, 2)

        ' The four parts together are the first 12 characters of Moto, so the result is those 12
        ' characters followed by the check digit.
        Return KANI + HATUHAN_KANRI_ID + CODE + KARI_NO + TmpDig



    End Function
    ''' <summary>
    ''' Either TRC option runs TRC_INSERT3 and the NAC option runs GetNocsData; with none checked
    ''' the click does nothing.
    ''' </summary>
    Private Sub but_Marc_Click(sender As Object, e As EventArgs) Handles but_Marc.Click
        'MARCインポート

        If rad_TRC.Checked Or rad_TRCUTF8.Checked Then
            TRC_INSERT3()

        ElseIf rad_NAC.Checked Then
            GetNocsData()
        End If
    End Sub
    ''' <summary>
    ''' Returns the next free ID of Ｔ＿図書詳細 through rMaxID: one above the current maximum, or 1 when
    ''' the table is empty. The connection, command and reader are class fields shared with
    ''' CReateNo, and Finally closes them on every Return path. On an exception the error is shown
    ''' and False is returned.
    ''' </summary>
    Private Function CReateID(ByRef rMaxID As String) As Boolean

        Dim SqlText As String = "SELECT Max(Ｔ＿図書詳細.ID) AS IDの最大 "
        SqlText = SqlText & "FROM Ｔ＿図書詳細 "

        Try

            oConn.ConnectionString = SvrConnection1
            oCommand.Connection = oConn
            oCommand.CommandText = SqlText

            oConn.Open()

            oDataReader = oCommand.ExecuteReader
            If oDataReader.HasRows = True Then

                oDataReader.Read()
                ' MAX over an empty table still gives one row holding NULL, so the empty table is
                ' handled here and not by HasRows.
                If oDataReader.Item("IDの最大") Is System.DBNull.Value Then
                    rMaxID = 1
                Else
                    rMaxID = oDataReader.Item("IDの最大") + 1
                End If
                Return True
            Else
                rMaxID = ""
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False

        Finally
            If Not (oDataReader Is Nothing) Then
                oDataReader.Close()
            End If

            If Not (oConn Is Nothing) Then
                oConn.Close()
            End If

        End Try

    End Function
    ''' <summary>
    ''' Follows the same pattern as CReateID but for the highest 登録番号 in Ｔ＿図書: the result is max +
    ''' 1, or 1 for an empty table, with the same shared fields and error handling.
    ''' </summary>
    Private Function CReateNo(ByRef rMaxTourokuNo As String) As Boolean

        Dim SqlText As String = "SELECT Max(登録番号) AS 登録番号の最大 "
        SqlText = SqlText & "FROM Ｔ＿図書 "

        Try

            oConn.ConnectionString = SvrConnection1
            oCommand.Connection = oConn
            oCommand.CommandText = SqlText

            oConn.Open()

            oDataReader = oCommand.ExecuteReader
            If oDataReader.HasRows = True Then

                oDataReader.Read()
                If oDataReader.Item("登録番号の最大") Is System.DBNull.Value Then
                    rMaxTourokuNo = 1
                Else
                    rMaxTourokuNo = oDataReader.Item("登録番号の最大") + 1
                End If
                Return True
            Else
                rMaxTourokuNo = ""
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False

        Finally
            If Not (oDataReader Is Nothing) Then
                oDataReader.Close()
            End If

            If Not (oConn Is Nothing) Then
                oConn.Close()
            End If

        End Try

    End Function
    ''' <summary>
    ''' Fills TAG_SRTNo, in token order, with the first 6 characters of each space-separated token,
    ''' trimmed and with every * removed. A &gt; anywhere sets rOverWrite to 1 and acts as a
    ''' separator. Example: 245ABC&gt;100*XY gives rOverWrite 1 and the entries 245ABC and 100XY.
    ''' </summary>
    Private Function 台帳のTRCDTag格納(sTRCD_TagValue As String, ByRef TAG_SRTNo As List(Of String), ByRef rOverWrite As Integer) As Boolean


        Try
            Dim sBuffTagValue As String
            If sTRCD_TagValue.Contains(">") = True Then

                rOverWrite = 1
                sBuffTagValue = sTRCD_TagValue.Trim.Replace(">", " ")
            Else

                rOverWrite = 0
                sBuffTagValue = sTRCD_TagValue.Trim

            End If

            '20181121 TagValueを分割

            Dim strarray() As String
            Dim Buff010 As String
            strarray = Split(sBuffTagValue, " ", -1, CompareMethod.Text)

            Dim i As Long

            ' With a single token, including a blank value, the cut is made without the empty
            ' check, so a value shorter than 6 characters goes to the error path.
            If UBound(strarray) = 0 Then

                Buff010 = strarray(0).Substring(0, 6)
                TAG_SRTNo.Add(Buff010.Trim.Replace("*", ""))

            Else
                For i = 0 To UBound(strarray)
                    ' Consecutive spaces produce empty tokens, which are skipped. A non-empty
                    ' token shorter than 6 characters makes Substring throw, so the method reports
                    ' it and returns False, keeping the entries already added.
                    If Not strarray(i) Is Nothing AndAlso Not strarray(i).Trim = "" Then
                        Buff010 = strarray(i).Substring(0, 6)
                        TAG_SRTNo.Add(Buff010.Trim.Replace("*", ""))
                    Else

                    End If
                Next
            End If
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Adds one sortable record for a data line to TAGDAT_TBL: a 3-character key, then a
    ''' 3-character priority, then the 6-character tag and the text, joined by Text_WK_Delimiter.
    ''' Tagデータの出力 later sorts these records and splits them on the same delimiter.
    ''' </summary>
    Private Function データのTag文言格納(sData_Text As String, sIn_Text As String, sTAG_SRTNo As List(Of String), ByRef TAGDAT_TBL As List(Of String)) As Boolean

        Dim TAGDAT_Buff As String
        Dim sOUT_SEQ_VAL As String
        Dim sOUT_KEY_VAL As String


        Try

            Dim Buff_TAG010 As String
            Dim i As Long


            Buff_TAG010 = Strings.Left(sIn_Text, 6)
            sOUT_KEY_VAL = 999
            ' A tag that matches no priority entry keeps 999, so it sorts after every listed tag
            ' with the same key.
            sOUT_SEQ_VAL = 999

            ' Characters 7 and 8 of the line become the key, padded with zeros to three: 01
            ' becomes 001, and a line of 6 characters or fewer gives 000.
            sOUT_KEY_VAL = Strings.Right("000" & Strings.Mid(sIn_Text, 7, 2), 3)

            Dim Tag_Len As String
            ' The first entry whose text, up to 6 characters, is a prefix of the tag wins, and its
            ' list index becomes the priority; empty entries are passed over. Example: tag 100ABC
            ' with entries 245 and 100 matches index 1, giving priority 001.
            For i = 0 To sTAG_SRTNo.Count - 1

                Tag_Len = sTAG_SRTNo.Item(i).Length
                If Tag_Len > 0 Then
                    If Tag_Len > 6 Then
                        Tag_Len = 6
                    End If
                    If Mid(sTAG_SRTNo.Item(i), 1, Tag_Len) = Mid(Buff_TAG010, 1, Tag_Len) Then
                        sOUT_SEQ_VAL = Strings.Right("000" & i.ToString, 3)
                        Exit For
                    End If
                End If
            Next

            '並び順番号 & 数字3ケタ + TAGNO + タグ文言
            TAGDAT_Buff = sOUT_KEY_VAL & sOUT_SEQ_VAL & Text_WK_Delimiter & _
                          Buff_TAG010 & Text_WK_Delimiter & _
                          sData_Text

            TAGDAT_TBL.Add(TAGDAT_Buff)

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Joins the text of each record into rText_WK in sorted key-then-priority order, adding one
    ''' space before each text unless it already starts with one. When rTagOverWrite is 1, each key
    ''' group is first cut down to one tag, and the other records are removed from the caller's
    ''' sTAGDAT_TBL itself. On an error, False is returned and rText_WK is left unchanged.
    ''' </summary>
    Private Function Tagデータの出力(ByRef sTAGDAT_TBL As List(Of String), ByRef rText_WK As String, rTagOverWrite As String) As Boolean

        Dim TAG_DATA As String = ""
        Dim TAG_TEXTBUFF As String = ""

        Try
            If rTagOverWrite = 1 Then
                Dim Item As YuSenJuniTAG

                Dim seq_item_table As Dictionary(Of String, List(Of String))
                Dim curr_seqno As Integer
                Dim prev_key As String
                Dim key_name As String

                ' The sort places each key group together in rising priority order, so the
                ' lower-SEQ rule below ends up keeping the tag with the group's best priority.
                sTAGDAT_TBL.Sort()

                Dim TAGDAT_TBL2 As New ArrayList
                Dim iTAGDAT_TBL As Long
                Dim aBuff() As String

                For iTAGDAT_TBL = 0 To sTAGDAT_TBL.Count - 1
                    aBuff = Split(sTAGDAT_TBL.Item(iTAGDAT_TBL), Text_WK_Delimiter, -1, CompareMethod.Text)
                    If UBound(aBuff) = 0 Then

                    Else
                        ' Records without a delimiter are skipped; the rest are split into key,
                        ' tag and priority.
                        TAGDAT_TBL2.Add(New YuSenJuniTAG(Mid(aBuff(0), 1, 3), aBuff(1), Mid(aBuff(0), 4, 3)))
                    End If

                Next

                seq_item_table = New Dictionary(Of String, List(Of String))
                curr_seqno = 1000
                prev_key = "999"

                For Each Item In TAGDAT_TBL2
                    key_name = Item.KEY
                    If prev_key <> key_name Then
                        prev_key = key_name
                        curr_seqno = 1000

                    End If
                    If Not seq_item_table.ContainsKey(key_name) Then
                        seq_item_table(key_name) = New List(Of String)
                    End If
                    ' A tag is recorded only when its SEQ is below the last one recorded for this
                    ' key. curr_seqno restarts at 1000 on each new key, so the first entry of a
                    ' group is always recorded, even one whose SEQ is 999 (not in the list).
                    If Integer.Parse(Item.SEQ) < curr_seqno Then
                        seq_item_table(key_name).Add(Item.TAG)
                        curr_seqno = Integer.Parse(Item.SEQ)
                    End If
                Next

                Dim x1 As Integer
                x1 = 0

                For Each Key As String In seq_item_table.Keys

                    Dim KOUHO As String
                    ' x1 advances in step with the For Each over Keys, and both enumerate the same
                    ' unchanged dictionary, so Item(x1) is this Key's entry. Value(0) is the first
                    ' tag recorded for the group, which always has at least one.
                    KOUHO = seq_item_table.ToList().Item(x1).Value(0)

                    ' The loop walks a copy because matching records are removed from sTAGDAT_TBL
                    ' inside it. Example: key 001 with tags 245ABC (priority 000) and 100XY (001)
                    ' gives KOUHO 245ABC, so the 100XY record is removed.
                    Dim aTAG_Data As List(Of String) = New List(Of String)(sTAGDAT_TBL)
                    For i As Long = 0 To aTAG_Data.Count - 1
                        Dim ichiran_moto As String = aTAG_Data.Item(i)
                        Dim aBuffsearch() As String = Split(aTAG_Data.Item(i), Text_WK_Delimiter, -1, CompareMethod.Text)

                        If UBound(aBuffsearch) = 0 Then
                            Continue For

                        End If

                        If Key = Mid(aBuffsearch(0), 1, 3) Then
                            If KOUHO = aBuffsearch(1) Then
                            Else
                                ' Remove deletes the first equal string, so each match removes
                                ' exactly one record.
                                sTAGDAT_TBL.Remove(ichiran_moto)
                            End If
                        End If
                    Next
                    x1 = x1 + 1
                Next

            End If

            '並び順番号でソート

            sTAGDAT_TBL.Sort()
            Dim i8Buff As Long
            Dim aTBL() As String

            ' After the removals the list is sorted again, so output follows key and then
            ' priority; a record with no delimiter is output whole.
            For i8Buff = 0 To sTAGDAT_TBL.Count - 1

                aTBL = Split(sTAGDAT_TBL.Item(i8Buff), Text_WK_Delimiter, -1, CompareMethod.Text)

                TAG_TEXTBUFF = ""

                If UBound(aTBL) = 0 Then

                    TAG_TEXTBUFF = sTAGDAT_TBL.Item(i8Buff)
                Else
                    TAG_TEXTBUFF = aTBL(2)
                End If

                '空白の調整
                If Strings.Left(TAG_TEXTBUFF, 1) = Space(1) Then
                    ' Example: the texts ABC and DEF produce " ABC DEF", so the result begins with
                    ' a space.
                    TAG_DATA = TAG_DATA + TAG_TEXTBUFF
                Else
                    TAG_DATA = TAG_DATA + Space(1) + TAG_TEXTBUFF
                End If

            Next

            rText_WK = TAG_DATA

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Writes the current record through Syousai_Insert when TTYPE is below 4. The clearing below
    ''' then runs whatever TTYPE is, resetting the Syomei, Series, Tyosyamei and Kenmei fields,
    ''' every Text_WK_ work field and Tag_Count, so nothing from this record carries into the next
    ''' import.
    ''' </summary>
    Private Sub INsert_Book()

        ' These three values are set before the call so Syousai_Insert never receives leftovers
        ' from an earlier record.
        Text_WK_F8 = ""
        MaxID = ""
        Text_WK_F40 = "0:00:00" '明示的な必要性を感じない

        If TTYPE < 4 Then

            Call Syousai_Insert(Text_WK_Tyosyamei, _
                                Text_WK_TyosyameiKn, _
                                Text_WK_Syomei, _
                                Text_WK_SyomeiKn, _
                                Text_WK_Sosyomei, _
                                Text_WK_SosyomeiKn, _
                                Text_WK_ShuPanSya, _
                                Text_WK_HanNen, _
                                Text_WK_Kakaku, _
                                Text_WK_PageSuu, _
                                Text_WK_Naiyo, _
                                Text_WK_Kenmei, _
                                Text_WK_HanGata, _
                                Text_WK_ISBN, _
                                Text_WK_TrcMarcNo, _
                                Text_WK_FkSyomei, _
                                Text_WK_FkSyomeiKn, _
                                MaxID, _
                                Text_WK_GakSyuKnNm, _
                                Text_WK_RiyoTaiSyo, _
                                Text_WK_BunRui, _
                                Text_WK_BaiTai, _
                                Text_WK_BeTsuOki, _
                                Text_WK_ToshoKigo, _
                                Text_WK_KanSatu, _
                                Text_WK_FukiJiko, _
                                Text_WK_F8, _
                                Text_WK_F40, _
                                Text_WK_TyuuKi, _
                                Text_WK_F30)

        Else
            ' TTYPE 1000 is reset to 1 without anything being written.
            If TTYPE = 1000 Then
                TTYPE = 1
            End If
        End If

        '価格に消費税セット(切捨て)

        '2017/02/04 消費税は表示以外の出力が掛かる機能は変更加えず
        Dim Kakaku As Integer
        Text_WK_F6 = Text_WK_Kakaku
        If Len(Text_WK_F6) > 0 Then
            If Len(S_Zei) > 0 Then
                Kakaku = Int(Text_WK_F6 * (1 + (CInt(S_Zei) / 100)))
            Else
                Kakaku = Int((Text_WK_F6))
            End If
        End If

        Syomei = ""
        SyomeiKana = ""
        Series = ""
        SeriesKana = ""
        Tyosyamei = ""
        TyosyameiKana = ""
        Kenmei = ""

        Text_WK_F2 = "" '記識区分
        Text_WK_F3 = "" '３区分
        Text_WK_F4 = "" '請求記号
        Text_WK_F5 = "" '言語区分

        Text_WK_F6 = "" '価格
        Text_WK_F7 = "" '定価
        Text_WK_F8 = "" '登録番号
        Text_WK_F9 = "" '登録日付
        Text_WK_F10 = "" '登録通番
        Text_WK_F11 = "" '同じ登録番号の冊数
        Text_WK_F12 = "" '基準コード（件名）
        Text_WK_F13 = "" '基準コード（分類）
        Text_WK_F14 = "" '基準コード（副出）
        Text_WK_F15 = "" '基準コード（人件名）
        Text_WK_F16 = "" '基準コード（地名件名）

        Text_WK_F20 = "" '選択項目
        Text_WK_TyuuKi = "" '注記
        Text_WK_F21 = "" '個別書誌

        Text_WK_F30 = "" 'で削入力文字
        Text_WK_F31 = "" '条件
        Text_WK_F32 = "" '型式

        Text_WK_Tyosyamei = ""    '著者名
        Text_WK_TyosyameiKn = ""    '著者名カナ
        Text_WK_Syomei = ""    '書名
        Text_WK_SyomeiKn = ""    '書名カナ
        Text_WK_Sosyomei = ""    'あわせタイトル
        Text_WK_SosyomeiKn = ""    'あわせタイトルカナ
        Text_WK_Naiyo = ""    '内容
        Text_WK_Kenmei = ""    '件名
        Text_WK_FkSyomei = ""    '副書名
        Text_WK_FkSyomeiKn = ""    '副書名カナ
        Text_WK_GakSyuKnNm = ""    '学習件名
        Text_WK_RiyoTaiSyo = ""    '利用対象
        Text_WK_KanSatu = ""    '記刊次
        Text_WK_BeTsuOki = ""    '別置記号
        Text_WK_BaiTai = ""    '媒体区分
        Text_WK_ToshoKigo = ""   '図書記号

        Text_WK_ShuPanSya = ""    '著編発行者
        Text_WK_PageSuu = ""    'ページ数・大きさ
        Text_WK_HanNen = ""    '出版年月
        Text_WK_Kakaku = ""    '価格
        Text_WK_HanGata = ""    '判型
        Text_WK_FukiJiko = ""    '付記事項

        Text_WK_BunRui = ""    '分類
        Text_WK_BaiTai = ""    '媒体
        Text_WK_TrcMarcNo = ""    'TRCMARC図書コード
        Text_WK_ISBN = ""    'ISBN
        ' Tag_Count starts again at 1 for the next record.
        Tag_Count = 1

    End Sub

End Class
