' Runs the National Diet Library detailed search and fills the result grid, along with the
' handlers that switch between search sources. The source radio handlers set the option buttons
' and call rad_click, which clears the inputs and tblDate and enables or disables the MARC-related
' buttons. CreateDG_MeiboList_JPN2 either hands an ISBN to the JPNBookSearch helpers or builds an
' OpenSearch query from the form fields. It then reads the returned feed twice: first to count
' items, then to parse them. While parsing, each item's values collect in form-level txt_* fields
' and become one tblDate row at the item's first seeAlso element. IsAlphabet and SetBaitai look up
' a media type when a subject value is made of letters only.
Imports prjSchoolPRO7.MC
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Xml

Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    '国立国会図書館詳細検索
#Region "国立国会図書館"

#End Region

#Region "文字チェック"
    ' =========================================================
    '     【機能】 アルファベットか否かの判定:IsAlphabet
    '     【機能詳細】
    '     【戻り値】 真  :アルファベット
    '                偽  :アルファベット以外
    '
    '     【備考】
    ' =========================================================
    Private Function IsAlphabet(ByVal Value As String) As Boolean
        ' Empty input counts as not alphabetic, so SetBaitai is never called with an empty code.
        If Len(Value) = 0 Then
            IsAlphabet = False
        Else
            Dim i As Long
            ' Each character must fall in a-z or A-Z. The first other character returns False at
            ' once, so "NDC" gives True and "N1" stops at its second character with False.
            For i = 1 To Len(Value)
                Select Case Mid(Value, i, 1)
                    Case "a" To "z" ' 小文字
                    Case "A" To "Z" ' 大文字
                    Case Else
                        IsAlphabet = False
                        Exit Function
                End Select
            Next i
            ' Reached only when every character passed the letter test.
            IsAlphabet = True

        End If
    End Function

    ''' <summary>
    ''' Looks up the media type name for the code Baitai and stores it in the form field txt_Baitai.
    ''' It is called from the subject handling below whenever a subject value is all letters.
    ''' </summary>
    Public Sub SetBaitai(ByVal Baitai As String)
        Dim SQLSTR As String = ""
        Dim Cn As New SqlConnection
        Dim Cm As New SqlCommand

        ' Reads the name column of the master row whose code equals the parameter.
        SQLSTR = "SELECT  媒体種別 "
        SQLSTR = SQLSTR & "FROM Ｔ＿媒体種別マスタ "
        SQLSTR = SQLSTR & "Where 媒体種別CD=@Baitai"
        Try
            ' 接続先文字列の設定
            Cn.ConnectionString = GetServerConnection()

            Cm.Connection = Cn
            Cm.CommandText = SQLSTR
            ' The code is bound as a parameter instead of being concatenated into the SQL text.
            Cm.Parameters.AddWithValue("@Baitai", Baitai)

            Cn.Open()

            ' Only the first returned row is read. When no row matches, reading the item raises an
            ' error that the empty Catch absorbs, so txt_Baitai keeps its previous value.
            Dim dr_baitai As SqlDataReader = Cm.ExecuteReader()
            dr_baitai.Read()
            ' 値が入っているか
            If dr_baitai.Item("媒体種別") Is DBNull.Value Then
                ' A NULL name in the master table is stored as an empty string.
                txt_Baitai = ""
            Else
                txt_Baitai = dr_baitai.Item("媒体種別")
            End If


        Catch ex As System.Exception
        Finally
            ' 必ずクローズ
            If Cn IsNot Nothing Then Cn.Close()
        End Try
    End Sub
#End Region
#Region "検索方法１"
    ''' <summary>
    ''' Clicking the TRC source re-enables the reading and series inputs, resets the two option
    ''' groups to RadioButton1 and RadioButton7, and then applies the source switch.
    ''' </summary>
    Private Sub rad_TRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_TRC.Click
        txt_YomiBook.Enabled = True
        txt_Series.Enabled = True
        txt_YomiAuthor.Enabled = True
        RadioButton1.Checked = True
        RadioButton7.Checked = True
        Call rad_click()
    End Sub
    ''' <summary>
    ''' Common reset for a change of search source, chosen by whichever source radio is checked.
    ''' </summary>
    Private Sub rad_click()
        ' For TRC sources, every search input is cleared before the list is rebuilt, and the MARC,
        ' Tooli and CD buttons are enabled.
        If rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            txt_No.Text = ""
            txt_BookName.Text = ""
            txt_YomiBook.Text = ""
            txt_Series.Text = ""
            txt_Author.Text = ""
            txt_YomiAuthor.Text = ""
            txt_Publish.Text = ""
            tblDate.Rows.Clear()
            but_Marc.Enabled = True
            but_Tooli.Enabled = True
            but_CD.Enabled = True
            ' CreateDG_MeiboList fills tblDate; CreateDG_MeiboList2 is tried only if that leaves
            ' no rows.
            CreateDG_MeiboList()
            If (tblDate.Rows.Count = 0) Then
                CreateDG_MeiboList2()
            End If
        ElseIf rad_Syosi.Checked = True Then
            ' For the catalogue, NAC and NDL sources, the results are only cleared and the three
            ' TRC-only buttons are disabled.
            tblDate.Rows.Clear()
            but_Marc.Enabled = False
            but_Tooli.Enabled = False
            but_CD.Enabled = False
        ElseIf rad_NAC.Checked = True Then
            tblDate.Rows.Clear()
            but_Marc.Enabled = False
            but_Tooli.Enabled = False
            but_CD.Enabled = False
        ElseIf rad_JPN.Checked = True Then
            tblDate.Rows.Clear()
            but_Marc.Enabled = False
            but_Tooli.Enabled = False
            but_CD.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' CheckedChanged fires both when rad_JPN becomes checked and when it becomes unchecked, so the
    ''' even-numbered option buttons are set and rad_click runs on both transitions.
    ''' </summary>
    Private Sub rad_JPN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_JPN.CheckedChanged
        RadioButton2.Checked = True
        RadioButton4.Checked = True
        RadioButton6.Checked = True
        RadioButton8.Checked = True
        RadioButton10.Checked = True
        Call rad_click()
    End Sub

    ''' <summary>
    ''' Unlike the click handler, this does not call rad_click, so the inputs and results stay as
    ''' they are.
    ''' </summary>
    Private Sub rad_TRC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_TRC.CheckedChanged
        txt_YomiBook.Enabled = True
        txt_Series.Enabled = True
        txt_YomiAuthor.Enabled = True
        RadioButton1.Checked = True
        RadioButton7.Checked = True
    End Sub

    Private Sub rad_Syosi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rad_Syosi.CheckedChanged
        txt_YomiBook.Enabled = True
        txt_Series.Enabled = True
        txt_YomiAuthor.Enabled = True
        RadioButton1.Checked = True
        RadioButton7.Checked = True
    End Sub

#Region "（国立国会図書館）詳細検索（日本語100文字）"
    ''' <summary>
    ''' Searches the National Diet Library and loads each matching record into tblDate as one row.
    ''' Filled ISBN input takes priority and the other fields are ignored. Afterwards the per-record
    ''' txt_* fields are reset for the next call, except when an exit path leaves early.
    ''' </summary>
    Private Sub CreateDG_MeiboList_JPN2()
        Dim Cn As New SqlConnection
        Dim Cm As New SqlCommand

        Dim i As Integer = 0

        Dim j As Integer = 0
        Dim l As Integer = 0
        Dim uD As Integer = 0
        Dim r As Integer = 0


        Dim f As Integer = 0
        Dim c As Integer = 0
        Dim g As Integer = 0
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim str As String = ""
        Dim i_Length As Integer = 0
        Dim buff As String = ""
        Dim buffKey As String = ""
        Dim buffRadio As String = ""
        Dim ISBNtest As String = ""



        ' Rows are always cleared, but the columns are defined only on the first call, when the
        ' table has none. The same schema is reused after that.
        tblDate.Rows.Clear()
        If tblDate.Columns.Count = 0 Then
            tblDate.Columns.Clear()
            ' The column order matters because rows are added below as positional value arrays.
            tblDate.Columns.Add(New DataColumn("ISBN", GetType(String))) 'ISBN
            tblDate.Columns.Add(New DataColumn("書名", GetType(String))) '書名
            tblDate.Columns.Add(New DataColumn("書名ふりがな", GetType(String))) '書名ふりがな
            tblDate.Columns.Add(New DataColumn("著者名", GetType(String))) '著者名
            tblDate.Columns.Add(New DataColumn("著者名ふりがな", GetType(String))) '著者名ふりがな
            tblDate.Columns.Add(New DataColumn("出版社", GetType(String))) '出版社
            tblDate.Columns.Add(New DataColumn("出版年", GetType(Integer))) '出版年
            tblDate.Columns.Add(New DataColumn("価格", GetType(Long))) '定価
            tblDate.Columns.Add(New DataColumn("叢書名等", GetType(String))) '叢書名等
            tblDate.Columns.Add(New DataColumn("頁数", GetType(String))) '頁数
            tblDate.Columns.Add(New DataColumn("分類記号", GetType(String))) '分類記号
            tblDate.Columns.Add(New DataColumn("別置記号", GetType(String))) '別置記号
            tblDate.Columns.Add(New DataColumn("件名", GetType(String))) '件名
            tblDate.Columns.Add(New DataColumn("内容", GetType(String))) '内容
            tblDate.Columns.Add(New DataColumn("判型", GetType(String))) '判型
            tblDate.Columns.Add(New DataColumn("巻冊記号", GetType(String))) '巻冊記号
            tblDate.Columns.Add(New DataColumn("付記事項", GetType(String))) '付記事項
            tblDate.Columns.Add(New DataColumn("叢書名等かな", GetType(String))) '叢書名等かな
            tblDate.Columns.Add(New DataColumn("登録番号", GetType(Double))) '登録番号
            tblDate.Columns.Add(New DataColumn("注記", GetType(String))) '注記
            tblDate.Columns.Add(New DataColumn("図書記号", GetType(String))) '図書記号
        End If
        Dim ImportNumMax As Integer
        Dim xmlDom As New System.Xml.XmlDocument()
        Dim arr_Extent As Object
        Dim control_num As String = ""
        Dim cnt As Integer = 0
        Dim page As Integer = 0

        Dim CountCheck As String = ""
        Dim AuthorNumMax As Integer = 0

        Dim Key As String = ""
        Dim KeyString As String = ""
        Dim ALSeach As String = ""
        Dim ALSeaCnt As Integer = 0
        Dim MojiCheck As Integer = 0
        Dim Moji As String = ""

        ' A non-empty ISBN box bypasses the keyword query entirely.
        If txt_No.Text <> "" Then
            ' Hyphens are stripped, so "4-12-345678-9" becomes "4123456789".
            Key = Replace(txt_No.Text, "-", "")
            'Mono の DataGrid は結び付けたままの空の表に行を足すと現在行が動かなくなるので、読み込む間は外す
            Grid_Date.DataSource = Nothing
            JPNBookSearch_BookData2(Key)  ' ISBNから、本のデータを引き抜く

            '書誌データがなかった場合、ISBNで同名本検索を行い、１件でもあれば書誌検索行う
            If tblDate.Rows.Count = 0 Then
                ' This is the fallback search when the direct ISBN lookup added no rows.
                JPNBookSearch_BookData2_(Key)
            End If

            ' The grid is rebound before the caption is built, because the caption reads the
            ' grid's current row.
            Grid_Date.DataSource = tblDate
            If tblDate.Rows.Count = 0 Then
                btn_copy.Enabled = False
                Grid_Date.CaptionText = "検索結果 - 該当データなし"
            Else
                btn_copy.Enabled = True
                ' Shows the current position over the total, for example "[ 1 / 1,234 ]" for the
                ' first row of 1234.
                Grid_Date.CaptionText = "検索結果　-　" _
                        & "[ " & Format(Grid_Date.CurrentCell.RowNumber + 1, "#,###") _
                        & " / " & Format(tblDate.Rows.Count, "#,###") & " ]"
                Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
            End If

            txt_No.Focus()
        Else
            ' Each filled field appends a name=value pair, joined with "&". A title "ABC" plus
            ' publisher "XYZ" gives "title=ABC&publisher=XYZ". Both radio branches use the same
            ' text.
            If Len(txt_BookName.Text) > 0 Then
                If RadioButton1.Checked Then
                    buffKey = txt_BookName.Text
                Else
                    buffKey = txt_BookName.Text
                End If
                If Key <> "" Then
                    Key = Key & "&title=" & buffKey
                Else
                    Key = "title=" & buffKey
                End If
            End If

            ' The series text is sent as a free-word "any" term rather than a dedicated series
            ' parameter.
            If Len(txt_Series.Text) > 0 Then
                '叢書名等
                If RadioButton5.Checked Then
                    buffKey = txt_Series.Text
                Else
                    buffKey = txt_Series.Text
                End If
                If Key <> "" Then
                    Key = Key & "&any=" & buffKey
                Else
                    Key = "any=" & buffKey
                End If
            End If

            If Len(txt_Author.Text) > 0 Then
                '著者
                If RadioButton7.Checked Then
                    buffKey = txt_Author.Text
                Else
                    buffKey = txt_Author.Text
                End If

                If Key <> "" Then
                    Key = Key & "&creator=" & buffKey
                Else
                    Key = "creator=" & buffKey
                End If
            End If

            ' The publisher is sent under "publisher" without any option-button choice.
            If txt_Publish.Text <> "" Then
                If Key <> "" Then
                    Key = Key & "&publisher=" & txt_Publish.Text
                Else
                    Key = "publisher=" & txt_Publish.Text
                End If
            End If

            ' Title and author readings are also sent as "any" terms, so the same key can appear
            ' several times in the query.
            If Len(txt_YomiBook.Text) > 0 Then
                '書名名前ふりがな
                If RadioButton3.Checked Then
                    buffKey = txt_YomiBook.Text
                Else
                    buffKey = txt_YomiBook.Text
                End If
                If Key <> "" Then
                    Key = Key & "&any=" & buffKey
                Else
                    Key = "any=" & buffKey
                End If
            End If


            ' Reading of the author name.
            If Len(txt_YomiAuthor.Text) > 0 Then
                '著者
                If RadioButton9.Checked Then
                    buffKey = txt_YomiAuthor.Text
                Else
                    buffKey = txt_YomiAuthor.Text
                End If

                If Key <> "" Then
                    Key = Key & "&any=" & buffKey
                Else
                    Key = "any=" & buffKey
                End If
            End If

            AuthorNumMax = 0
            ' The base address comes from the NdlSearchUrl app setting, and dpid restricts the
            ' search to the NDL catalogue. With every field empty, the query carries only the dpid
            ' parameter.
            Dim url As String = System.Configuration.ConfigurationManager.AppSettings("NdlSearchUrl") & "/api/opensearch?" & Key & "&dpid=iss-ndl-opac"

            Try
                Dim readerSettings As New System.Xml.XmlReaderSettings()
                '　セキュリティー・レベルの設定 
                readerSettings.DtdProcessing = DtdProcessing.Parse


                ' First pass: loads the whole feed only to count its item elements.
                Using xmlReader = System.Xml.XmlReader.Create(url)

                    Dim xdoc As New System.Xml.XmlDocument
                    xdoc.Load(xmlReader)

                    ' XmlElement を取得する
                    Dim TagList As System.Xml.XmlNodeList
                    ' ルート要素を取得する
                    Dim root As System.Xml.XmlElement = xdoc.DocumentElement
                    ' XmlElement を取得する
                    TagList = xdoc.SelectNodes("//item")
                    ' XmlElementの数をコンソールに出力
                    Console.WriteLine("item数をカウント " & TagList.Count)

                    ' No items ends the search here, before the grid is detached. The final field
                    ' reset is skipped.
                    If TagList.Count = 0 Then
                        MessageBox.Show("該当する書誌データが存在しません。", "報告", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    ' Temporarily holds the item count so the 200-item limit can be checked after
                    ' the reader is closed.
                    AuthorNumMax = TagList.Count
                End Using


                '200件以上の場合
                If AuthorNumMax >= 200 Then
                    ' Two hundred or more items are refused, and the second pass is skipped.
                    ' tblDate stays empty, and the caption is not updated because uD is 2.
                    MessageBox.Show("検索件数が200件を超えました。検索条件を追加して、再度検索してください。", "国立国会図書館データ検索エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    AuthorNumMax = 0
                    uD = 2
                Else

                    ' From here AuthorNumMax acts as a flag. 0 means the current record has not
                    ' yet been written; 1 means it has.
                    AuthorNumMax = 0
                    'Mono の DataGrid は結び付けたままの空の表に行を足すと現在行が動かなくなるので、読み込む間は外す
                    Grid_Date.DataSource = Nothing
                    ' 反復処理する  
                    Using xmlReader = System.Xml.XmlReader.Create(url)

                        '引数に指定されたローカル名を持つ要素の位置まで ノードを読み込む
                        xmlReader.ReadToFollowing("channel")

                        ' Second pass: a forward-only read over every element after channel,
                        ' including channel-level elements before the first item.
                        While xmlReader.Read
                            If xmlReader.NodeType = XmlNodeType.Element Then

                                ' 読み込まれたノードごとにメソッドを実行する
                                Select Case xmlReader.LocalName
                                    ' A title starts a new record and clears the flag, so the next
                                    ' seeAlso writes the row.
                                    Case "title"
                                        txt_BookNamea = xmlReader.ReadString()
                                        AuthorNumMax = 0
                                    Case "titleTranscription"
                                        ' Readings are converted to half-width characters before
                                        ' being stored.
                                        txt_BookName_Y = Microsoft.VisualBasic.StrConv(xmlReader.ReadString(), VbStrConv.Narrow)
                                    Case "creator"
                                        ' Commas become spaces and all digits and hyphens are
                                        ' removed. "Author, A, 1950-" becomes "Author A " with a
                                        ' trailing space, which drops the attached years.
                                        Dim authorName As String = xmlReader.ReadString()
                                        authorName = authorName.Replace(", ", " ")
                                        authorName = authorName.Replace("，", " ")

                                        authorName = authorName.Replace(",", " ")
                                        authorName = System.Text.RegularExpressions.Regex.Replace(authorName, "[0-9-]", "")

                                        '著者名
                                        If IsNull(txt_Authora) Then
                                            ' The first creator is stored. Later creators of the
                                            ' same record are appended after " / ", depending on
                                            ' how IsNull judges the field.
                                            txt_Authora = authorName
                                        Else
                                            txt_Authora = txt_Authora & " / " & authorName
                                        End If
                                    ' Same cleanup as creator except for the plain half-width
                                    ' comma, then converted to half-width.
                                    Case "creatorTranscription"
                                        '著者名
                                        Dim authorName_Y As String = xmlReader.ReadString()
                                        authorName_Y = authorName_Y.Replace(", ", " ")
                                        authorName_Y = authorName_Y.Replace("，", " ")
                                        authorName_Y = System.Text.RegularExpressions.Regex.Replace(authorName_Y, "[0-9-]", "")
                                        If IsNull(txt_Author_Y) Then
                                            txt_Author_Y = Microsoft.VisualBasic.StrConv(authorName_Y, VbStrConv.Narrow)
                                        Else
                                            txt_Author_Y = txt_Author_Y & " / " & Microsoft.VisualBasic.StrConv(authorName_Y, VbStrConv.Narrow)
                                        End If
                                        l = 0
                                    Case "seriesTitle"
                                        txt_Seriesa = xmlReader.ReadString()
                                    Case "seriesTitleTranscription"
                                        txt_Series_Y = Microsoft.VisualBasic.StrConv(xmlReader.ReadString(), VbStrConv.Narrow)
                                    Case "publisher"
                                        '出版者
                                        txt_Publisha = xmlReader.ReadString()
                                    ' The publication year is kept as text here. It is converted
                                    ' when the row is added to the Integer column.
                                    Case "date"
                                        '文献日付
                                        txt_Year = xmlReader.ReadString()
                                        ' A date that IsNumeric rejects becomes DBNull, so the
                                        ' year column stays empty.
                                        If IsNumeric(txt_Year) = False Then
                                            txt_Year = DBNull.Value
                                        End If
                                    ' The value is narrowed first so that full-width digits and
                                    ' "（税込）" match the half-width patterns.
                                    Case "price"
                                        '価格 @ 定価税込み のような記録なので、数値だけ取り出し
                                        Dim price_str As String = Microsoft.VisualBasic.StrConv(xmlReader.ReadString(), VbStrConv.Narrow)
                                        ' "１,２００円（税込）" narrows to "1,200円(税込)", and the two
                                        ' removals leave "1,200". That passes IsNumeric, and the
                                        ' regex then yields "1200".
                                        price_str = Replace(price_str, "円", "")
                                        price_str = Replace(price_str, "(税込)", "")
                                        If IsNumeric(price_str) Then
                                            price_str = System.Text.RegularExpressions.Regex.Replace(price_str, "[^0-9.]", "")
                                            ' Prices that stay non-numeric leave txt_Cost at its
                                            ' previous value, which is DBNull after a reset.
                                            txt_Cost = price_str
                                        End If
                                    Case "extent"
                                        '@ページ数＋サイズ のような記録なので、数値とサイズに分割
                                        arr_Extent = Split(xmlReader.ReadString(), " ; ")
                                        ' "123p ; 21cm" splits into page "123p" and size "21cm".
                                        ' Dots and spaces are removed from the page part.
                                        txt_Page = Microsoft.VisualBasic.StrConv(arr_Extent(0), VbStrConv.Narrow)
                                        txt_Page = txt_Page.Replace(".", "")
                                        txt_Page = txt_Page.Replace(" ", "")
                                        ' Without a " ; " separator there is only one element, so
                                        ' the size is left unchanged.
                                        If UBound(arr_Extent) > 0 Then txt_Size = Microsoft.VisualBasic.StrConv(arr_Extent(1), VbStrConv.Narrow)

                                    Case "identifier"
                                        'ISBN
                                        If cnt = 0 Then
                                            ' Hyphens are removed. A 10-character value loses its
                                            ' last (check) character, so "4123456789" becomes
                                            ' "412345678".
                                            buff = Microsoft.VisualBasic.StrConv(xmlReader.ReadString(), VbStrConv.Narrow)
                                            buff = Replace(buff, "-", "")
                                            If Len(buff) = 10 Then
                                                buff = Mid(buff, 1, 9)
                                            End If

                                            If IsNumeric(buff) Then
                                                i_Length = Len(buff)
                                                ' Only numeric values starting with 9 or 4 are used.
                                                ' The string is compared with a number through VB's
                                                ' implicit conversion.
                                                If (buff.Substring(0, 1) = 9) Or (buff.Substring(0, 1) = 4) Then
                                                    If IsNumeric(Mid(buff, 1, (i_Length - 1))) = True Then
                                                        buff = Replace(buff, "-", "")
                                                        If buff.Length = 9 Then
                                                            ' The nine-digit core is passed to ISBN_13, and its
                                                            ' result becomes the row's ISBN.
                                                            txt_ISBN = ISBN_13(buff)
                                                        ElseIf buff.Length = 10 Then
                                                            buff = buff.Substring(0, 9)
                                                            txt_ISBN = ISBN_13(buff)
                                                        ElseIf buff.Length = 13 Then
                                                            ' A 13-digit value drops its three-digit prefix and
                                                            ' its check digit. "9784123456789" yields
                                                            ' "412345678", the same nine-digit core as the
                                                            ' 10-digit form above.
                                                            buff = buff.Substring(3, 9)
                                                            txt_ISBN = ISBN_13(buff)
                                                        Else
                                                        End If

                                                        If y = 1 Then
                                                            cnt = 1
                                                        End If
                                                    End If
                                                Else
                                                End If
                                            Else
                                                ' Non-numeric identifiers, such as URLs, only set y
                                                ' and leave txt_ISBN untouched.
                                                y = 9
                                            End If

                                        Else

                                        End If
                                    ' Numeric subjects are treated as classification numbers.
                                    ' Subjects made only of letters are treated as media codes.
                                    Case "subject"
                                        '分類記号
                                        Dim sakou_num As String = Microsoft.VisualBasic.StrConv(xmlReader.ReadString(), VbStrConv.Narrow)
                                        If IsNumeric(sakou_num) Then
                                            ' "913.6" stays "913.6", and any character other than
                                            ' a digit or a dot is removed. A numeric subject also
                                            ' clears any media type set earlier in the same
                                            ' record.
                                            sakou_num = System.Text.RegularExpressions.Regex.Replace(sakou_num, "[^0-9.]", "")
                                            txt_Bunrui = sakou_num
                                            txt_Baitai = ""
                                        ElseIf IsAlphabet(sakou_num) Then
                                            ' Runs a database lookup for every letters-only
                                            ' subject, so the last one in the record wins.
                                            Call SetBaitai(sakou_num)
                                        End If
                                    Case "description"
                                        '注記
                                        Dim Chyuki As String = xmlReader.ReadString()
                                        If IsNull(Chyuki) = False Then
                                            ' Descriptions that begin with "<" are skipped and
                                            ' keep the earlier note.
                                            If Chyuki.Substring(0, 1) <> "<" Then
                                                txt_Chyuki = Chyuki
                                            End If
                                        Else
                                            txt_Chyuki = ""
                                        End If
                                    Case "seeAlso"
                                        ' A second seeAlso in the same record does nothing until
                                        ' the next title clears the flag.
                                        If AuthorNumMax = 1 Then
                                        ElseIf AuthorNumMax = 0 Then
                                            ' The values fill the columns by position. The 17th
                                            ' and 18th values land in 付記事項 and 叢書名等かな, and the
                                            ' last three columns are left empty.
                                            tblDate.Rows.Add(New Object() {txt_ISBN, txt_BookNamea, txt_BookName_Y, txt_Authora, txt_Author_Y, txt_Publisha _
                                                    , txt_Year, txt_Cost, txt_Seriesa, txt_Page, txt_Bunrui, txt_Kigou, txt_Matter _
                                                    , txt_Content, txt_Size, txt_Kansatu, txt_Chyuki, txt_Series_Y})
                                            y = 0
                                            ' Every collected field is cleared so the next record
                                            ' does not inherit values. Cost and year use DBNull so
                                            ' their typed columns receive nulls.
                                            txt_Author_Y = ""
                                            txt_Matter = ""
                                            txt_Cost = System.DBNull.Value
                                            txt_Page = ""
                                            txt_Size = ""
                                            txt_Content = ""
                                            txt_BookNamea = ""
                                            txt_Authora = ""
                                            txt_Publisha = ""
                                            txt_Bunrui = ""
                                            txt_Baitai = ""
                                            txt_Year = System.DBNull.Value
                                            txt_Seriesa = ""
                                            txt_BookName_Y = ""
                                            txt_Series_Y = ""
                                            txt_ISBN = "" '手入力
                                            txt_Kigou = ""
                                            txt_Kansatu = ""
                                            txt_Fuki = ""
                                            txt_Chyuki = ""

                                            ' Marks the record as written.
                                            AuthorNumMax = 1
                                        End If
                                End Select

                                ' ループを抜ける
                                If uD > 0 Then
                                    Exit While
                                End If
                            End If
                        End While
                    End Using
                End If
                ' After loading, rows whose title does not contain the entered title are removed.
                ImportNumMax = tblDate.Rows.Count - 1
                If txt_BookName.Text.Trim.Length > 0 Then
                    ' Iterates backwards because deleting a newly added row removes it from the
                    ' collection at once and shifts the later indexes.
                    For i = ImportNumMax To 0 Step -1
                        If tblDate.Rows(i).Item("書名").ToString.IndexOf(txt_BookName.Text.Trim) = -1 Then
                            tblDate.Rows(i).Delete()
                        End If
                    Next
                    ' Commits the deletions before the next filter recounts the rows.
                    tblDate.AcceptChanges()
                End If


                ' The same containment filter is applied to the title reading.
                If txt_YomiBook.Text.Trim.Length > 0 Then
                    ImportNumMax = tblDate.Rows.Count - 1
                    For i = ImportNumMax To 0 Step -1
                        If tblDate.Rows(i).Item("書名ふりがな").ToString.IndexOf(txt_YomiBook.Text.Trim) = -1 Then
                            tblDate.Rows(i).Delete()
                        End If
                    Next
                    tblDate.AcceptChanges()
                End If
                ' The same containment filter is applied to the series name.
                If txt_Series.Text.Trim.Length > 0 Then
                    ImportNumMax = tblDate.Rows.Count - 1
                    For i = ImportNumMax To 0 Step -1
                        If tblDate.Rows(i).Item("叢書名等").ToString.IndexOf(txt_Series.Text.Trim) = -1 Then
                            tblDate.Rows(i).Delete()
                        End If
                    Next
                    tblDate.AcceptChanges()
                End If
                ' The grid is rebound even after the 200-item refusal, then showing an empty
                ' table.
                Grid_Date.DataSource = tblDate
                ' The caption is left alone after the 200-item refusal so it does not replace that
                ' message with "no data".
                If uD <> 2 Then
                    If tblDate.Rows.Count = 0 Then
                        btn_copy.Enabled = False
                        Grid_Date.CaptionText = "検索結果 - 該当データなし"
                    Else
                        btn_copy.Enabled = True
                        Grid_Date.CaptionText = "検索結果　-　" _
                                & "[ " & Format(Grid_Date.CurrentCell.RowNumber + 1, "#,###") _
                                & " / " & Format(tblDate.Rows.Count, "#,###") & " ]"
                        Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
                    End If
                End If

            Catch ex As System.Exception
                ' Any error shows the raw message followed by a fixed notice. The Exit Sub skips
                ' the field reset below.
                MsgBox(ex.Message)
                MessageBox.Show("国立国会図書館データを検索できません。", "国立国会図書館データ検索エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub

            Finally
                ' 必ずクローズ
                If Cn IsNot Nothing Then Cn.Close()
            End Try
            ' Clears the per-record fields after a completed search so that values from the last
            ' parsed item do not carry into the next call.
            y = 0




            txt_Author_Y = ""
            txt_Matter = ""
            txt_Cost = System.DBNull.Value
            txt_Page = ""
            txt_Size = ""
            txt_Content = ""
            txt_BookNamea = ""
            txt_Authora = ""
            txt_Publisha = ""
            txt_Bunrui = ""
            txt_Baitai = ""
            txt_Year = System.DBNull.Value
            txt_Seriesa = ""
            txt_BookName_Y = ""
            txt_Series_Y = ""
            txt_ISBN = "" '手入力
            txt_Kigou = ""
            txt_Kansatu = ""
            txt_Fuki = ""

            txt_Chyuki = ""

            txt_No.Focus()

        End If
    End Sub
#End Region
#End Region

End Class
