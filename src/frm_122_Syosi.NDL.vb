' Searches the NDL Search RSS feed using terms from the form's text boxes and radio buttons, turns
' accepted items into rows of tblDate and shows them in Grid_Date. The query string is built
' first. The feed is then read twice: once into an XmlDocument only to count items and stop when
' there are none, and once as a stream whose nodes fill the form-level txt_ fields. For items
' whose link passes a check, an RDF document is also streamed to add readings, subjects, price,
' extent and abstract. The txt_ fields are state shared by all the per-node cases: an item's
' values build up in them until the next item boundary writes a row and clears them.
Imports System.Data.SqlClient
Imports System.Xml

Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the catalogue search from the entered terms, fills tblDate with one row per accepted
    ''' item and binds it to Grid_Date. The item being read is held in the txt_ fields.
    ''' </summary>
    Private Sub CreateDG_MeiboList_JPN()

        Dim Connect As SqlConnection = New SqlConnection
        Dim cmd As SqlCommand = New SqlCommand

        ' Rows are cleared on every search, but the column set is built only while the table has
        ' none, so every later call reuses the schema made on the first call.
        tblDate.Rows.Clear()
        If tblDate.Columns.Count = 0 Then
            tblDate.Columns.Clear()
            tblDate.Columns.Add(New DataColumn("ISBN", GetType(String)))
            tblDate.Columns.Add(New DataColumn("書名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("書名ふりがな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("著者名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("著者名ふりがな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("出版社", GetType(String)))
            tblDate.Columns.Add(New DataColumn("出版年", GetType(Integer)))
            tblDate.Columns.Add(New DataColumn("価格", GetType(Long)))
            tblDate.Columns.Add(New DataColumn("叢書名等", GetType(String)))
            tblDate.Columns.Add(New DataColumn("頁数", GetType(String)))
            tblDate.Columns.Add(New DataColumn("分類記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("別置記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("件名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("内容", GetType(String)))
            tblDate.Columns.Add(New DataColumn("判型", GetType(String)))
            tblDate.Columns.Add(New DataColumn("巻冊記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("付記事項", GetType(String)))
            tblDate.Columns.Add(New DataColumn("叢書名等かな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("登録番号", GetType(Double)))
            tblDate.Columns.Add(New DataColumn("TRCMARCNO", GetType(String)))
            tblDate.Columns.Add(New DataColumn("図書記号", GetType(String)))
        End If

        Dim xmlDoc As New System.Xml.XmlDocument
        Dim tmp_text As String
        Dim buff As Object
        Dim i As Integer
        Dim Cnt_Tag As Integer = 0            'ノードカウント
        Dim Cnt As Integer = 0                'item_1件あたりのノード
        Dim Cnt_Link As Integer = 0           'URL確定用カウント
        Dim Cnt_Link_IS As Integer = 0        'ISBN代替URL確定用カウント
        Dim Cnt_List As Integer = 0           'リストUP用カウント
        Dim Cnt_FullList As Integer = 0       '全件数カウント
        Dim Cnt_Author As Integer = 0         '著者名複数カウント
        Dim Cnt_SerchEnd As Integer = 0
        Dim Cnt_Detail As Integer = 0         '書誌を取得するたびにUP 0の場合書誌取得未完
        Dim Tmp_FullData As String = ""
        Dim Tmp_Target As String = ""
        ' Cnt_FullData becomes 1 once an "any=" parameter has been written; later free-text terms
        ' (publisher, title reading, author reading) are then added to that same value after a
        ' space instead of starting a second "any=".
        Dim Cnt_FullData As Integer = 0


        ' The query is assembled as name=value pairs joined by "&", with the terms inserted as
        ' typed. Example: an empty ISBN, title "abc" with RadioButton1 checked, author "xyz" with
        ' RadioButton7 unchecked and publisher "pqr" give "rft.title=abc*&any=xyz pqr".
        If txt_No.Text <> "" Then
            Tmp_FullData = "rft.isbn=" + txt_No.Text
        End If

        ' Title and series are alternatives: the series text is used only when the title box is
        ' empty, and both are sent as rft.title. The title wildcard is "*", while the series
        ' wildcard is "%".
        If Len(txt_BookName.Text) > 0 Then
            If RadioButton1.Checked Then
                Tmp_Target = txt_BookName.Text + "*"
            Else
                Tmp_Target = txt_BookName.Text
            End If
            If Tmp_FullData <> "" Then
                Tmp_FullData = Tmp_FullData + "&rft.title=" & Tmp_Target
            Else
                Tmp_FullData = "rft.title=" & Tmp_Target
            End If

        ElseIf Len(txt_Series.Text) > 0 Then
            If RadioButton5.Checked Then
                Tmp_Target = txt_Series.Text + "%"
            Else
                Tmp_Target = txt_Series.Text
            End If
            If Tmp_FullData <> "" Then
                Tmp_FullData = Tmp_FullData + "&rft.title=" & Tmp_Target
            Else
                Tmp_FullData = "rft.title=" & Tmp_Target
            End If

        End If

        ' The author text opens the any= value; the "%" suffix is added only when RadioButton7 is
        ' checked.
        If Len(txt_Author.Text) > 0 Then
            If RadioButton7.Checked Then
                Tmp_Target = txt_Author.Text + "%"
            Else
                Tmp_Target = txt_Author.Text
            End If
            If Tmp_FullData <> "" Then
                Tmp_FullData = Tmp_FullData + "&any=" & Tmp_Target
                Cnt_FullData = 1
            Else
                Tmp_FullData = "any=" & Tmp_Target
                Cnt_FullData = 1
            End If
        End If

        ' The publisher is never given a wildcard. It joins an existing any= value with a space or
        ' starts one.
        If txt_Publish.Text <> "" Then
            If Tmp_FullData <> "" Then
                If Cnt_FullData = 1 Then
                    Tmp_FullData = Tmp_FullData + " " + txt_Publish.Text
                Else
                    Tmp_FullData = Tmp_FullData + "&any=" + txt_Publish.Text
                    Cnt_FullData = 1
                End If
            Else
                Tmp_FullData = "any=" + txt_Publish.Text
                Cnt_FullData = 1
            End If
        End If

        If Len(txt_YomiBook.Text) > 0 Then
            If RadioButton3.Checked Then
                Tmp_Target = txt_YomiBook.Text + "%"
            Else
                Tmp_Target = txt_YomiBook.Text
            End If
            If Tmp_FullData <> "" Then
                If Cnt_FullData = 1 Then
                    Tmp_FullData = Tmp_FullData + " " + Tmp_Target
                Else
                    Tmp_FullData = Tmp_FullData + "&any=" + Tmp_Target
                    Cnt_FullData = 1
                End If
            Else
                Tmp_FullData = "any=" + Tmp_Target
                Cnt_FullData = 1
            End If
        End If

        ' The author reading is the last term, so the flag is not updated here. Like the others,
        ' it either joins the existing any= value with a space or starts a new one.
        If Len(txt_YomiAuthor.Text) > 0 Then
            If RadioButton9.Checked Then
                Tmp_Target = txt_YomiAuthor.Text + "%"
            Else
                Tmp_Target = txt_YomiAuthor.Text
            End If
            If Tmp_FullData <> "" Then
                If Cnt_FullData = 1 Then
                    Tmp_FullData = Tmp_FullData + " " + Tmp_Target
                Else
                    Tmp_FullData = Tmp_FullData + "&any=" + Tmp_Target
                End If
            Else
                Tmp_FullData = "any=" + Tmp_Target
            End If
        End If

        Dim Cnt_DataN As Integer = 0
        ' Tmp_FullData is added to a fixed advanced-search feed address. With no terms entered, it
        ' adds nothing and the address ends in "&".
        Dim url As String = "https://ndlsearch.ndl.go.jp/books.rss?gpid=iss-ndl-opac&search_mode=advanced&" + Tmp_FullData

        Try
            Dim xmlData As XmlDocument
            Dim xList As XmlNodeList
            Dim xNode As XmlElement

            '件数の確認
            Using reader As XmlReader = XmlReader.Create(url)
                xmlData = New XmlDocument
                xmlData.Load(reader)
                xNode = xmlData.DocumentElement

                xList = xmlData.SelectNodes("//item")
                Console.WriteLine("item数をカウント " & xList.Count)
                If xList.Count = 0 Then
                    MessageBox.Show("該当する書誌データが存在しません。", "報告", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
                    ' Exit Sub leaves through the Finally, so the grid binding and the field reset
                    ' at the end do not run.
                    Exit Sub
                Else
                    Cnt_DataN = xList.Count
                End If
            End Using
            ' The second pass streams the same feed. It skips to the channel element and then
            ' waits for the first item element. From there the nested loop reads every remaining
            ' node of the feed, so control never returns to this outer loop for later items.
            Using reader_1 As XmlReader = XmlReader.Create(url)

                reader_1.ReadToFollowing("channel")

                While reader_1.Read()
                    If reader_1.NodeType = XmlNodeType.Element Then
                        Select Case (reader_1.LocalName)
                            Case "item"
                                ' Cases match on LocalName only, without checking NodeType or
                                ' namespace prefix, so any node with a matching local name enters
                                ' its case.
                                While reader_1.Read()
                                    Select Case (reader_1.LocalName)
                                        Case "link"
                                            tmp_text = StrConv((reader_1.ReadString), vbNarrow)
                                            buff = Split(tmp_text, "/")
                                            Dim n_tmp As String = buff(4)
                                            Dim tmp_parts = Split(n_tmp, "-")
                                            Dim yy As Integer = CInt(Mid(tmp_parts(0), 9, 2))
                                            Dim f_length As Integer = 0
                                            If yy < 3 Then
                                                Cnt_Link = 1
                                                ' url is reused for the RDF address, which is the
                                                ' narrowed link plus ".rdf". The feed reader was
                                                ' already opened with the old value, so overwriting
                                                ' it does not affect the feed pass.
                                                url = tmp_text + ".rdf"
                                                Try
                                                    ' Each linked item opens its own RDF document while
                                                    ' the feed stream stays open, so every linked item
                                                    ' costs one extra request. An Exit While inside a
                                                    ' nested loop below ends only that nested loop. One
                                                    ' placed directly in this Select ends the RDF
                                                    ' reading for the item and keeps whatever was
                                                    ' collected so far.
                                                    Using reader_2 As System.Xml.XmlReader = XmlReader.Create(url)

                                                        reader_2.ReadToFollowing("rdf:RDF")
                                                        While reader_2.Read()
                                                            If reader_2.NodeType = XmlNodeType.Element Then
                                                                Select Case (reader_2.LocalName)
                                                                    Case "identifier"        'ISBN
                                                                        tmp_text = reader_2.ReadString
                                                                        tmp_text = Replace(tmp_text, "-", "")
                                                                        ' An identifier that is still non-numeric after
                                                                        ' hyphens are removed stops the RDF reading. The
                                                                        ' ISBN itself is never stored from here; it comes
                                                                        ' from the feed.
                                                                        If Not (IsNumeric(tmp_text)) Then
                                                                            i = 1
                                                                            Exit While
                                                                        End If
                                                                    Case "BibResource"
                                                                        '"BibResource/"が複数設定されている場合があり、一つ目を題名とする、二つ目以降は情報を取得せず
                                                                        f_length = f_length + 1
                                                                        ' f_length is declared afresh in each link case, so
                                                                        ' the count is per RDF document, and reading stops
                                                                        ' at the second occurrence.
                                                                        If f_length > 1 Then
                                                                            i = 1
                                                                            Exit While
                                                                        End If
                                                                    Case "creator"   '著者名及びその読み
                                                                        Cnt_Author = 1
                                                                        ' This loop reads on past the creator element until
                                                                        ' a node named publisher, so every transcription
                                                                        ' before the publisher is gathered. Each reading has
                                                                        ' ", " and the full-width comma turned into spaces,
                                                                        ' is narrowed, and is joined to earlier ones with "
                                                                        ' / ". Cnt_Author counts Agent nodes and drops back
                                                                        ' to 0 at each reading; name nodes are passed over.
                                                                        While reader_2.Read()
                                                                            Dim tmp_Author As String
                                                                            Select Case (reader_2.LocalName)
                                                                                Case "Agent"  '著者が複数
                                                                                    Cnt_Author = Cnt_Author + 1
                                                                                Case "name"   '著者名
                                                                                Case "transcription"   '著者名読み
                                                                                    tmp_Author = reader_2.ReadString
                                                                                    tmp_Author = tmp_Author.Replace(", ", " ")
                                                                                    tmp_Author = tmp_Author.Replace("，", " ")
                                                                                    ' IsNull decides whether this reading is assigned as
                                                                                    ' the first one or appended after " / ". The item
                                                                                    ' reset leaves the field as "", so which branch the
                                                                                    ' first reading takes depends on how IsNull treats
                                                                                    ' that value.
                                                                                    If IsNull(txt_Author_Y) Then
                                                                                        txt_Author_Y = StrConv(tmp_Author, vbNarrow)
                                                                                    Else
                                                                                        txt_Author_Y = txt_Author_Y + " / " + StrConv(tmp_Author, vbNarrow)
                                                                                    End If
                                                                                    Cnt_Author = 0
                                                                                Case "publisher"   '出版者
                                                                                    i = 1
                                                                                    Exit While
                                                                            End Select
                                                                        End While
                                                                    Case "subject"   '件名
                                                                        ' The subject loop reads on past the subject
                                                                        ' element. Value and transcription texts are joined
                                                                        ' with spaces into txt_Matter, and any price or
                                                                        ' extent met before a language node is handled here
                                                                        ' as well. A language or extent node ends the loop.
                                                                        While reader_2.Read()
                                                                            Select Case (reader_2.LocalName)
                                                                                Case "value"
                                                                                    If IsNull(txt_Matter) Then      '件名
                                                                                        txt_Matter = reader_2.ReadString
                                                                                    Else
                                                                                        txt_Matter = txt_Matter + " " + reader_2.ReadString
                                                                                    End If
                                                                                Case "transcription"
                                                                                    If IsNull(txt_Matter) Then      '件名
                                                                                        txt_Matter = reader_2.ReadString
                                                                                    Else
                                                                                        txt_Matter = txt_Matter + " " + reader_2.ReadString
                                                                                    End If
                                                                                Case "language"
                                                                                    'URL_rdfからは言語と媒体は識別できない
                                                                                    i = 1
                                                                                    Exit While
                                                                                Case "price"
                                                                                    Dim tmp_price As String
                                                                                    tmp_price = StrConv(reader_2.ReadString, vbNarrow)
                                                                                    tmp_price = Replace(tmp_price, "円", "")
                                                                                    tmp_price = Replace(tmp_price, "(税込)", "")
                                                                                    If IsNumeric(tmp_price) = True Then
                                                                                        tmp_price = System.Text.RegularExpressions.Regex.Replace(tmp_price, "[^0-9.]", "")
                                                                                        txt_Cost = tmp_price
                                                                                    End If
                                                                                Case "extent"    '大きさ
                                                                                    ' Same split as in the outer "extent" case.
                                                                                    buff = Split(reader_2.ReadString, " ; ")

                                                                                    txt_Page = StrConv(buff(0), vbNarrow)
                                                                                    txt_Page = txt_Page.Replace(".", "")
                                                                                    txt_Page = txt_Page.Replace(" ", "")

                                                                                    If UBound(buff) > 0 Then txt_Size = StrConv(buff(1), vbNarrow)
                                                                                    i = 1
                                                                                    Exit While
                                                                            End Select

                                                                        End While
                                                                    ' The price is narrowed first, so full-width digits
                                                                    ' and parentheses match the half-width text removed
                                                                    ' next. Example: "1,500円(税込)" becomes "1,500",
                                                                    ' passes IsNumeric (which accepts the group
                                                                    ' separator), and the regex leaves "1500". A value
                                                                    ' that is still not numeric leaves txt_Cost
                                                                    ' unchanged.
                                                                    Case "price"     '価格
                                                                        Dim tmp_price As String
                                                                        tmp_price = StrConv(reader_2.ReadString, vbNarrow)
                                                                        tmp_price = Replace(tmp_price, "円", "")
                                                                        tmp_price = Replace(tmp_price, "(税込)", "")
                                                                        If IsNumeric(tmp_price) = True Then
                                                                            tmp_price = System.Text.RegularExpressions.Regex.Replace(tmp_price, "[^0-9.]", "")
                                                                            txt_Cost = tmp_price
                                                                        End If
                                                                    Case "extent"    '大きさ
                                                                        ' Expects "pages ; size": "254 p. ; 19 cm" gives
                                                                        ' pages "254p" and size "19 cm". Without " ; "
                                                                        ' only the pages are taken.
                                                                        buff = Split(reader_2.ReadString, " ; ")

                                                                        txt_Page = StrConv(buff(0), vbNarrow)
                                                                        txt_Page = txt_Page.Replace(".", "")
                                                                        txt_Page = txt_Page.Replace(" ", "")

                                                                        If UBound(buff) > 0 Then txt_Size = StrConv(buff(1), vbNarrow)
                                                                    Case "abstract"  '内容
                                                                        txt_Content = reader_2.ReadString.Replace(",", "、")
                                                                    Case "metadata"
                                                                        ' A metadata node ends the RDF reading with i = 1;
                                                                        ' the accessRights case below ends it without
                                                                        ' setting i.
                                                                        i = 1
                                                                        Exit While
                                                                    Case "accessRights"
                                                                        Exit While
                                                                End Select
                                                            End If

                                                        End While
                                                    End Using
                                                Catch ex As Exception
                                                    Cnt_Link = 9  '詳細を取得できない書誌は対象外とする
                                                    txt_Author_Y = ""
                                                    txt_Matter = ""
                                                    txt_Cost = DBNull.Value
                                                    txt_Page = ""
                                                    txt_Size = ""
                                                    txt_Content = ""
                                                    txt_BookNamea = ""
                                                    txt_Authora = ""
                                                    txt_Publisha = ""
                                                    txt_Bunrui = ""
                                                    txt_Baitai = ""
                                                    txt_Year = DBNull.Value
                                                    txt_Seriesa = ""
                                                    txt_BookName_Y = ""
                                                    txt_Series_Y = ""
                                                    txt_ISBN = ""
                                                    txt_Kigou = ""
                                                    txt_Kansatu = ""
                                                    txt_Fuki = ""
                                                    txt_Chyuki = ""
                                                End Try
                                            End If


                                        ' Only the first title in an item is kept. Later nodes
                                        ' named title are ignored until the item reset empties the
                                        ' field.
                                        Case "title"         '書名
                                            If txt_BookNamea = "" Then
                                                txt_BookNamea = reader_1.ReadString
                                            End If

                                        ' The volume text is added to the title in full-width
                                        ' form, and its digits and dots alone are added to the
                                        ' title reading in half-width form. Example: volume "2"
                                        ' appends "２" to the title and "2" to the reading. A
                                        ' titleTranscription node read afterwards replaces the
                                        ' reading entirely.
                                        Case "volume"        '書名
                                            tmp_text = reader_1.ReadString
                                            txt_BookNamea += StrConv(tmp_text, vbWide)
                                            tmp_text = System.Text.RegularExpressions.Regex.Replace(tmp_text, "[^0-9.]", "")
                                            txt_BookName_Y += StrConv(tmp_text, vbNarrow)
                                        ' Comma separators in names become spaces, and several
                                        ' authors are joined with " / ". For example, "Surname,
                                        ' Given" and "Other, Name" give "Surname Given / Other
                                        ' Name".
                                        Case "author"        '著者名
                                            tmp_text = reader_1.ReadString
                                            tmp_text = tmp_text.Replace(", ", " ")
                                            tmp_text = tmp_text.Replace("，", " ")
                                            tmp_text = tmp_text.Replace(",", " ")
                                            If IsNull(txt_Authora) Then
                                                txt_Authora = tmp_text
                                            Else
                                                txt_Authora = txt_Authora + " / " + tmp_text
                                            End If
                                        ' A later publisher node overwrites an earlier one.
                                        Case "publisher"      '出版社
                                            txt_Publisha = reader_1.ReadString
                                        ' A numeric subject becomes the classification with only
                                        ' digits and dots kept, and it clears txt_Baitai. A
                                        ' non-numeric subject that IsAlphabet accepts goes to
                                        ' SetBaitai. Any other subject is ignored.
                                        Case "subject"       '分類記号
                                            Dim tmp_bunrui As String
                                            tmp_bunrui = StrConv(reader_1.ReadString, vbNarrow)
                                            If IsNumeric(tmp_bunrui) Then
                                                tmp_bunrui = System.Text.RegularExpressions.Regex.Replace(tmp_bunrui, "[^0-9.]", "")
                                                txt_Bunrui = tmp_bunrui
                                                txt_Baitai = ""
                                            Else
                                                If IsAlphabet(tmp_bunrui) Then
                                                    SetBaitai(tmp_bunrui)

                                                End If
                                            End If
                                        ' Only the first four characters are kept, so "2010.5"
                                        ' gives "2010". This value is later converted for the
                                        ' Integer column.
                                        Case "issued"        '出版年
                                            txt_Year = Mid(reader_1.ReadString, 1, 4)
                                        Case "seriesTitle"   '叢書名
                                            txt_Seriesa = reader_1.ReadString
                                        Case "titleTranscription"   '書名よみがな
                                            txt_BookName_Y = StrConv(reader_1.ReadString, vbNarrow)
                                        Case "seriesTitleTranscription"   '叢書名よみがな
                                            txt_Series_Y = StrConv(reader_1.ReadString, vbNarrow)
                                        ' Once hyphens are removed, the value must be numeric
                                        ' after a trailing X is trimmed and must be longer than
                                        ' nine characters. Example: "4-12345-678-X" becomes
                                        ' "412345678X", which has length 10, so its first nine
                                        ' characters "412345678" go to ISBN_13. A 13-character
                                        ' "9784123456789" passes characters 4 to 12, the same
                                        ' "412345678". Lengths 11, 12 and above 13 leave txt_ISBN
                                        ' as it was.
                                        Case "identifier"     'ISBN
                                            If Cnt_Link_IS = 0 Then
                                                Dim tmp_identifier As String, i_Length As Integer
                                                tmp_identifier = StrConv(reader_1.ReadString, vbNarrow)
                                                tmp_identifier = Replace(tmp_identifier, "-", "")
                                                If IsNumeric(UCase(tmp_identifier).TrimEnd("X"c)) Then
                                                    i_Length = Len(tmp_identifier)
                                                    If i_Length > 9 Then
                                                        If IsNumeric(Mid(tmp_identifier, 1, i_Length - 1)) Then
                                                            tmp_identifier = Replace(tmp_identifier, "-", "")
                                                            If tmp_identifier.Length = 9 Then
                                                                txt_ISBN = ISBN_13(tmp_identifier)
                                                            ElseIf tmp_identifier.Length = 10 Then
                                                                tmp_identifier = tmp_identifier.Substring(0, 9)
                                                                txt_ISBN = ISBN_13(tmp_identifier)
                                                            ElseIf tmp_identifier.Length = 13 Then
                                                                tmp_identifier = tmp_identifier.Substring(3, 9)
                                                                txt_ISBN = ISBN_13(tmp_identifier)
                                                            End If
                                                            ' Once an ISBN has been taken for a linked item,
                                                            ' Cnt_Link_IS blocks later identifier nodes in the
                                                            ' same item. If the link has not been seen yet, a
                                                            ' later identifier can still replace it.
                                                            If Cnt_Link = 1 Then
                                                                Cnt_Link_IS = 1
                                                            End If
                                                        End If
                                                    Else
                                                        ' Setting 9 drops the item only if no later link
                                                        ' node in the same item sets Cnt_Link back to 1. The
                                                        ' outcome therefore depends on the order of link and
                                                        ' identifier in the feed.
                                                        Cnt_Link = 9  'ISBNが9桁以下は対象外とする
                                                    End If
                                                Else
                                                    Cnt_Link = 9  'ISBNなしは対象外とする

                                                End If
                                            End If
                                        ' Reached on both the end tag of one item and the start
                                        ' tag of the next. Only an item whose link passed the
                                        ' link check (Cnt_Link = 1) is added; items left at 0 or
                                        ' set to 9 are dropped. Every per-item field is then reset
                                        ' so nothing leaks into the next record.
                                        Case "item"
                                            If Cnt_Link < 9 And Cnt_Link > 0 Then
                                                ' Values are positional and fill the first 18
                                                ' columns made at the top in that order; the last three
                                                ' columns stay null, so reordering the columns means
                                                ' reordering this array. txt_Year and txt_Cost must
                                                ' convert to the Integer and Long columns here, and
                                                ' a failure goes to the outer Catch and ends the
                                                ' search.
                                                tblDate.Rows.Add(New Object() {txt_ISBN, txt_BookNamea, txt_BookName_Y, txt_Authora, txt_Author_Y, txt_Publisha, txt_Year, txt_Cost, txt_Seriesa, txt_Page, txt_Bunrui, txt_Kigou, txt_Matter, txt_Content, txt_Size, txt_Kansatu, txt_Chyuki, txt_Series_Y})
                                                ' AcceptChanges marks the new row as unchanged
                                                ' rather than added.
                                                tblDate.AcceptChanges()
                                            End If
                                            Cnt_Link = 0
                                            txt_Author_Y = ""
                                            txt_Matter = ""
                                            ' Year and cost are reset to DBNull.Value rather than
                                            ' "", so an item without them gives a null in the
                                            ' Integer and Long columns instead of a string that
                                            ' fails conversion.
                                            txt_Cost = DBNull.Value
                                            txt_Page = ""
                                            txt_Size = ""
                                            txt_Content = ""
                                            txt_BookNamea = ""
                                            txt_Authora = ""
                                            txt_Publisha = ""
                                            txt_Bunrui = ""
                                            txt_Baitai = ""
                                            txt_Year = DBNull.Value
                                            txt_Seriesa = ""
                                            txt_BookName_Y = ""
                                            txt_Series_Y = ""
                                            txt_ISBN = ""
                                            txt_Kigou = ""
                                            txt_Kansatu = ""
                                            ' txt_Fuki and txt_Chyuki are not reset in this case,
                                            ' but the clears right after the Select empty them.
                                            Cnt_Link_IS = 0
                                    End Select
                                    ' These four fields are cleared after every node read in the
                                    ' item loop, so a value set while handling one node does not
                                    ' survive to the next.
                                    txt_Kigou = ""
                                    txt_Kansatu = ""
                                    txt_Fuki = ""
                                    txt_Chyuki = ""
                                    ' Cnt_DataN is fixed by the first pass, so with 100 or more
                                    ' items this fires on the first node after the first item
                                    ' starts, before any row is added. Setting i = 2 then skips
                                    ' the caption update after the loop.
                                    If Cnt_DataN >= 100 Then
                                        MessageBox.Show("検索件数が100件を超えました。検索条件を追加して、再度検索してください。", "国立国会図書館データ検索エラー", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
                                        i = 2
                                        Exit While
                                    End If
                                End While
                        End Select
                        ' i = 1 set in the RDF cases only ends those inner loops, and by the time
                        ' this runs the item loop has read the whole feed. Only i = 2 changes the
                        ' outcome, at the caption update after the loop.
                        If i > 0 Then
                            Exit While
                        End If
                    End If
                End While
            End Using

            ' When the 100-item limit was hit (i = 2), the caption and copy button keep their
            ' state from the previous search. The grid is still bound below, to the table emptied
            ' at the start.
            If i <> 2 Then
                If tblDate.Rows.Count = 0 Then
                    Me.btn_copy.Enabled = False
                    Grid_Date.CaptionText = "検索結果 - 該当データなし"
                Else
                    Me.btn_copy.Enabled = True
                    ' The caption shows the current grid row, counted from 1, over the row count,
                    ' e.g. "[ 1 / 25 ]". "#,###" adds group separators, so 1234 rows show as
                    ' "1,234". The current cell is read before the table is bound a few lines
                    ' below.
                    Grid_Date.CaptionText = "検索結果　-　" & "[ " & Format$(Me.Grid_Date.CurrentCell.RowNumber + 1, "#,###") & " / " & Format$(tblDate.Rows.Count, "#,###") & " ]"        '※
                    Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
                End If
            End If
            ' Binding runs on every path that gets past the counting pass, including the 100-item
            ' case.
            Grid_Date.DataSource = tblDate

        Catch ex As Exception
            ' The exception text is shown first, then a fixed message. Rows added before the
            ' failure stay in tblDate, but this exit skips the binding and the field reset.
            MsgBox(ex.Message)
            MessageBox.Show("国立国会図書館データを検索できません。", "国立国会図書館データ検索エラー", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
            Exit Sub
        Finally
            If Connect IsNot Nothing Then
                Connect.Close()
            End If
        End Try
        ' Resets the per-item fields for the next search. The exits on an empty feed and in the
        ' Catch skip this reset, so values can carry over to the next call.
        Cnt_Link = 0
        txt_Author_Y = ""
        txt_Matter = ""
        txt_Cost = DBNull.Value
        txt_Page = ""
        txt_Size = ""
        txt_Content = ""
        txt_BookNamea = ""
        txt_Authora = ""
        txt_Publisha = ""
        txt_Bunrui = ""
        txt_Baitai = ""
        txt_Year = DBNull.Value
        txt_Seriesa = ""
        txt_BookName_Y = ""
        txt_Series_Y = ""
        txt_ISBN = ""
        txt_Kigou = ""
        txt_Kansatu = ""
        txt_Fuki = ""
        txt_Chyuki = ""

        ' Focus goes back to the ISBN box, ready for the next search.
        Me.txt_No.Focus()

    End Sub

End Class
