' Looks up a book by ISBN through an SRU searchRetrieve service and turns the first bibliographic
' record found into one row of the form's tblDate table. JPNBookSearch_BookData2_ reshapes the
' ISBN and builds the request URL. GetWebClient fetches the XML, and GetNodes returns its
' dcndl:BibResource elements as a Collection. Sixteen XPath expressions are then read in order
' from the first record, each result is cleaned into one of the form's txt_ fields, and those
' fields are copied into the row and reset. Some fields are appended to rather than replaced, so
' that reset keeps one lookup's data out of the next.
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True after adding one row to tblDate. It returns False, the function's default
    ''' value, when the cleaned ISBN is empty or no BibResource comes back. txt_ISBN is set before
    ''' either check.
    ''' </summary>
    Private Function JPNBookSearch_BookData2_(ByVal IN_BOOK_ISBN As String) As Boolean
        Dim strSQL As String = ""
        Dim WkSQL As String = ""
        Dim CMA As New SqlClient.SqlConnection
        Dim CMD As New SqlClient.SqlCommand
        Dim work_BOOK_CODER As String = ""
        Dim work_BOOK_ISBN1 As String = ""
        Dim ISBN_CHK As String = ""

        'ISBN分割・整形
        ISBN_CHK = IN_BOOK_ISBN
        ' Hyphens are removed so the Select below works on character count alone, e.g.
        ' 4-123456-78-X becomes the 10 characters 412345678X.
        ISBN_CHK = Replace(ISBN_CHK, "-", "")
        Dim wISBNa, wISBNb, wISBNc, wISBNd, wISBNe As String

        ' Only lengths 9, 10 and 13 are reshaped. Any other length falls to Case Else, which keeps
        ' the input as given for txt_ISBN and leaves ISBN_CHK hyphen-free for the query.
        Select Case ISBN_CHK.Length
            Case 9
                ' A 9-character body is regrouped 1-6-2, e.g. 412345678 gives 4-123456-78.
                wISBNa = ISBN_CHK.Substring(0, 1)
                wISBNb = ISBN_CHK.Substring(1, 6)
                wISBNc = ISBN_CHK.Substring(7, 2)
                IN_BOOK_ISBN = wISBNa & "-" & wISBNb & "-" & wISBNc

                ' The regrouped value gets four leading and two trailing ? before it goes to
                ' MC.Str.ConvWhereCondition and is prefixed with ISBN and a space.
                WkSQL = "????" & IN_BOOK_ISBN & "??"
                WkSQL = "ISBN " & MC.Str.ConvWhereCondition(WkSQL, Nothing, Nothing)

                work_BOOK_CODER = WkSQL
            Case 10
                IN_BOOK_ISBN = IN_BOOK_ISBN.Substring(0, 9)
                ' As in the 9-character case, only the first nine characters are regrouped, so the
                ' trailing check character is dropped: 412345678X gives 4-123456-78.
                wISBNa = ISBN_CHK.Substring(0, 1)
                wISBNb = ISBN_CHK.Substring(1, 6)
                wISBNc = ISBN_CHK.Substring(7, 2)
                IN_BOOK_ISBN = wISBNa & "-" & wISBNb & "-" & wISBNc

                work_BOOK_ISBN1 = "????" & IN_BOOK_ISBN & "??"
                work_BOOK_ISBN1 = "ISBN " & MC.Str.ConvWhereCondition(work_BOOK_ISBN1, Nothing, Nothing)

                work_BOOK_CODER = work_BOOK_ISBN1
            Case 13
                ' A 13-digit ISBN is regrouped 3-1-6-2-1 into ISBN_CHK itself, e.g. 9784123456789
                ' becomes 978-4-123456-78-9. That hyphenated form is what the query sends, while
                ' the 9- and 10-character cases send hyphen-free characters.
                wISBNa = ISBN_CHK.Substring(0, 3)
                wISBNb = ISBN_CHK.Substring(3, 1)
                wISBNc = ISBN_CHK.Substring(4, 6)
                wISBNd = ISBN_CHK.Substring(10, 2)
                wISBNe = ISBN_CHK.Substring(12, 1)
                ISBN_CHK = wISBNa & "-" & wISBNb & "-" & wISBNc & "-" & wISBNd & "-" & wISBNe
                work_BOOK_CODER = ISBN_CHK
            Case Else
                work_BOOK_CODER = IN_BOOK_ISBN
        End Select

        ' Hyphens are removed again, so txt_ISBN holds an unhyphenated value whichever branch ran.
        work_BOOK_CODER = Replace(work_BOOK_CODER, "-", "")

        txt_ISBN = work_BOOK_CODER

        Dim doc As New XmlDocument()
        Dim moji As Object
        Dim a As Integer = 0, b As Integer = 0, c As Integer = 0, d As Integer = 0, r As Integer = 0, s As Integer = 0,
                        k As Integer = 0, t As Integer = 0, w As Integer = 0, kaigyou As String = ""

        ' ISBN_CHK is empty only when the input was empty or held nothing but hyphens, so no
        ' request goes out for a blank ISBN.
        If ISBN_CHK = "" Then
            Return False
        End If

        ' The base address comes from the NdlSearchUrl app setting. The parameters ask for
        ' dcndl-schema records packed as XML, bibliographic records only.
        Dim wUrl As String = System.Configuration.ConfigurationManager.AppSettings("NdlSearchUrl") & "/api/sru?operation=searchRetrieve" &
                "&version=1.2" &
                "&recordSchema=dcndl" &
                "&onlyBib=true" &
                "&recordPacking=xml"
        ' The query is isbn="…" AND dpid=iss-ndl-opac iss-yunika, percent-encoded by hand: %3d is
        ' =, %22 a quote, %20 a space. ISBN_CHK is inserted as is.
        wUrl = wUrl & "&query=isbn%3d%22" & ISBN_CHK & "%22"
        wUrl = wUrl & "%20AND%20dpid%3diss-ndl-opac%20iss-yunika"
        Debug.Print(wUrl)

        ' After a failed download GetWebClient has already shown an error and returned empty text,
        ' or it has returned Nothing.
        Dim oRes As String = GetWebClient(wUrl)
        Debug.Print(oRes)

        'Xmlで取得したデータをコレクションへ格納
        Dim wColl As Collection = GetNodes("/searchRetrieveResponse/records/record/recordData/rdf:RDF/dcndl:BibResource", oRes)
        Debug.Print(wColl.Count)

        ' When nothing matched, the txt_ fields are neither written to tblDate nor reset, and the
        ' function returns False.
        If wColl.Count > 0 Then

            'Xpath
            Dim xpath As String() = New String(16) {}
            ' Index 0 is unused, so q runs 1 to 16 and matches the Case numbers below. Entries 6
            ' and 7 share one path, and the loop tells them apart by q: it keeps ndc9 notations
            ' for 6 and ndc10 notations for 7.
            xpath(1) = "dcterms:title"                                            '書名
            xpath(2) = "dc:creator"                                               '著者名
            xpath(3) = "dcterms:publisher/foaf:Agent/foaf:name"                   '出版者
            xpath(4) = "dcterms:issued"                                           '出版年
            xpath(5) = "dcterms:description"                                      '注記
            xpath(6) = "dcterms:subject/@rdf:resource"                            '分類記号
            xpath(7) = "dcterms:subject/@rdf:resource"                            '分類記号
            xpath(8) = "dcterms:creator//dcndl:transcription"                     '著者名
            xpath(9) = "dcterms:subject//rdf:value"                               '件名
            xpath(10) = "dc:title//dcndl:transcription"                           '書名(Y)
            xpath(11) = "dcterms:extent"                                          'ﾍﾟｰｼﾞ・大きさ
            xpath(12) = "dcterms:abstract"                                        '要旨ほか
            xpath(13) = "dcndl:price"                                             '定価
            xpath(14) = "dcndl:partInformation"                                   '内容
            xpath(15) = "dcndl:seriesTitle/rdf:Description/rdf:value"           'シリーズ
            xpath(16) = "dcndl:seriesTitle/rdf:Description/dcndl:transcription" 'シリーズ(Y)

            ' A class resource is split into scheme and notation. Text ending in class/ndc10/913.6
            ' gives SubMatches(0) = ndc10 and SubMatches(1) = 913.6, because the greedy first
            ' group backs off only to the last slash.
            Dim pattern As String = "http://id\.ndl\.go.jp/class/(.*)/(.*)"
            Dim regexp As Object = CreateObject("VBScript.RegExp")
            regexp.Pattern = pattern
            regexp.Global = True
            Dim SearchOut2 As Object
            Dim SearchOut As Boolean
            For q As Integer = 1 To UBound(xpath)

                ' Only the first record, wColl(1) in the 1-based Collection, is read even when
                ' several match. SelectNodes runs relative to that BibResource.
                Dim _Node As Object = wColl(1).SelectNodes(xpath(q))
                Dim wKaigyou As String = ""

                For Each oNode As Object In _Node
                    ' Values are joined with line breaks. No break follows when the text so far is
                    ' exactly the NDC conversion note, in full- or half-width form, so the next
                    ' value is glued straight onto the note; case 5 later strips the note.
                    If Len(wKaigyou) > 0 Then
                        If wKaigyou = "NDC（9版）はNDC（10版）を自動変換した値である。" Then
                        ElseIf wKaigyou = "NDC(9版)はNDC(10版)を自動変換した値である｡" Then
                        Else
                            wKaigyou = wKaigyou & vbCrLf
                        End If
                    End If
                    ' Text that matches the class pattern is never appended as it stands. For q 6
                    ' and 7 only the notation of the matching scheme is kept, and any other match
                    ' is dropped. A line break added before a dropped node stays in the text.
                    SearchOut = True
                    SearchOut2 = regexp.Execute(oNode.Text)
                    If SearchOut2.Count > 0 Then
                        SearchOut = False
                        If q = 6 And SearchOut2(0).SubMatches(0) = "ndc9" Then
                            wKaigyou = wKaigyou & SearchOut2(0).SubMatches(1)
                        ElseIf q = 7 And SearchOut2(0).SubMatches(0) = "ndc10" Then
                            wKaigyou = wKaigyou & SearchOut2(0).SubMatches(1)
                        End If
                    End If
                    If SearchOut = True Then
                        wKaigyou = wKaigyou & oNode.Text
                    End If
                Next

                Debug.Print(wKaigyou)

                ' Each q writes or extends one form field. A later step can overwrite an earlier
                ' one, as case 7 does with case 6's txt_Bunrui.
                Select Case q
                    Case 1                                                   '書名
                        '----------------------------------------
                        txt_BookNamea = wKaigyou
                        '----------------------------------------

                    Case 2                                                   '著者名
                        '----------------------------------------
                        Dim wKaigyou_Spc As String = wKaigyou.Replace(vbCrLf, "、")
                        ' Several creators are joined with 、, and commas inside a name become
                        ' spaces. ", " is replaced before the bare comma so that "Surname, Given"
                        ' gives one space, not two.
                        wKaigyou_Spc = wKaigyou_Spc.Replace(", ", " ")
                        wKaigyou_Spc = wKaigyou_Spc.Replace("，", " ")
                        wKaigyou_Spc = wKaigyou_Spc.Replace(",", " ")
                        txt_Authora = wKaigyou_Spc
                        '----------------------------------------

                    Case 3                                                   '出版者
                        '----------------------------------------
                        txt_Publisha = wKaigyou.Replace(vbCrLf, "、")
                        '----------------------------------------

                    Case 4                                                   '出版年
                        '----------------------------------------
                        ' Keeps the first 4 characters of the issue date. Example: "2015.3" gives
                        ' "2015".
                        txt_Year = Mid(wKaigyou, 1, 4)
                        '----------------------------------------
                    Case 5                                                   '注記
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            ' The note is removed together with its leading 、 first, so the
                            ' separator added by the join goes with it. Replacing the bare note
                            ' first would leave a stray 、.
                            Dim wKaigyou_Spc As String = wKaigyou.Replace(vbCrLf, "、")
                            wKaigyou_Spc = wKaigyou_Spc.Replace("、NDC（9版）はNDC（10版）を自動変換した値である。", " ")
                            wKaigyou_Spc = wKaigyou_Spc.Replace("、NDC(9版)はNDC(10版)を自動変換した値である｡", " ")
                            wKaigyou_Spc = wKaigyou_Spc.Replace("NDC（9版）はNDC（10版）を自動変換した値である。", " ")
                            wKaigyou_Spc = wKaigyou_Spc.Replace("NDC(9版)はNDC(10版)を自動変換した値である｡", " ")
                            wKaigyou_Spc = wKaigyou_Spc.Replace(", ", " ")
                            wKaigyou_Spc = wKaigyou_Spc.Replace("，", " ")
                            ' A note that is exactly 発売 is not stored. Anything else is narrowed
                            ' to half-width characters before being written.
                            If wKaigyou_Spc <> "発売" Then
                                txt_Chyuki = StrConv(wKaigyou_Spc, VbStrConv.Narrow)
                            End If
                        End If
                        '----------------------------------------

                    Case 6                                                   '分類記号9
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            Dim wKaigyou_Mid As String = wKaigyou
                            ' Only text that parses as a number is kept, so several notations
                            ' joined by line breaks leave txt_Bunrui unchanged. The replace then
                            ' drops any characters IsNumeric tolerates that are not digits or a
                            ' dot.
                            If IsNumeric(wKaigyou_Mid) Then
                                wKaigyou_Mid = System.Text.RegularExpressions.Regex.Replace(wKaigyou_Mid, "[^0-9.]", "")
                                txt_Bunrui = wKaigyou_Mid
                            End If
                        End If
                        '----------------------------------------

                    Case 7                                                   '分類記号10
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            ' Runs after case 6, so a numeric NDC 10 notation replaces the NDC 9
                            ' one in txt_Bunrui.
                            Dim wKaigyou_Mid As String = wKaigyou
                            If IsNumeric(wKaigyou_Mid) Then
                                wKaigyou_Mid = System.Text.RegularExpressions.Regex.Replace(wKaigyou_Mid, "[^0-9.]", "")
                                txt_Bunrui = wKaigyou_Mid
                            End If
                        End If
                        '----------------------------------------

                    Case 8                                                   '著者名(Y)
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            Dim wKaigyou_Spc As String = wKaigyou.Replace(vbCrLf, "、")
                            wKaigyou_Spc = wKaigyou_Spc.Replace(", ", " ")
                            wKaigyou_Spc = wKaigyou_Spc.Replace("，", " ")
                            wKaigyou_Spc = wKaigyou_Spc.Replace(",", " ")
                            ' Readings are appended to whatever txt_Author_Y already holds,
                            ' separated by two spaces. Trim removes the leading gap when the field
                            ' started empty, and only the reset after the row is added clears it.
                            txt_Author_Y = Trim(txt_Author_Y & "  " & StrConv(wKaigyou_Spc, VbStrConv.Narrow))
                        End If
                        '----------------------------------------

                    Case 9                                                   '件名
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            ' Subject headings are joined with 、 and appended to txt_Matter after
                            ' a space.
                            txt_Matter = Trim(txt_Matter & " " & wKaigyou.Replace(vbCrLf, "、"))
                        End If
                        '----------------------------------------

                    Case 10                                                  '書名(Y)
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            txt_BookName_Y = StrConv(wKaigyou, VbStrConv.Narrow)
                        End If
                        '----------------------------------------

                    Case 11                                                  'ﾍﾟｰｼﾞ・大きさ
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            ' Extent is split on " ; ", e.g. 254p ; 19cm gives 254p for txt_Page
                            ' and 19cm for txt_Size. UBound used as a condition is True only when
                            ' a second part exists, so text without the separator, empty text
                            ' included, clears both fields; any third part is ignored.
                            moji = Split(wKaigyou, " ; ")
                            If UBound(moji) Then
                                txt_Page = StrConv(moji(0), VbStrConv.Narrow)
                                Dim PageSPC As String = txt_Page
                                PageSPC = PageSPC.Replace(", ", " ")
                                PageSPC = PageSPC.Replace("，", " ")
                                txt_Page = PageSPC
                                txt_Size = StrConv(moji(1), VbStrConv.Narrow)
                            Else
                                txt_Page = ""
                                txt_Size = ""
                            End If
                        Else
                            txt_Page = ""
                            txt_Size = ""
                        End If
                        '----------------------------------------

                    Case 12                                                  '内容
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            Dim wKaigyou_Spc As String = wKaigyou.Replace(vbCrLf, "、")
                            ' Line breaks and commas in the abstract both become 、 before it is
                            ' stored as txt_Content.
                            txt_Content = wKaigyou_Spc.Replace(",", "、")
                        End If
                        '----------------------------------------

                    Case 13                                                  '定価
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            ' Narrowing first turns full-width digits and commas into ASCII, so
                            ' the filter keeps the digits: １，５００円 becomes 1,500円 and then 1500.
                            Dim wKaigyou_Mid As String = StrConv(wKaigyou, VbStrConv.Narrow)
                            wKaigyou_Mid = System.Text.RegularExpressions.Regex.Replace(wKaigyou_Mid, "[^0-9.]", "")
                            txt_Cost = wKaigyou_Mid
                        End If
                        '----------------------------------------
                    Case 14                                                  '内容
                        '----------------------------------------
                        If IsNull(wKaigyou) = False Then
                            '件名追加
                            Dim wKaigyou_Spc As String = wKaigyou.Replace(vbCrLf, "、")
                            '件名連結
                            If IsNull(txt_Content) Then
                                txt_Content = wKaigyou_Spc.Replace(",", "、")
                            Else
                                ' When the content from case 12 is kept, the part information
                                ' follows it after ／ and a space, with its commas turned into 、.
                                txt_Content = txt_Content & "／ " & wKaigyou_Spc.Replace(",", "、")
                            End If
                        End If

                    Case 15  'シリーズ
                        '-----------------------------------------------
                        'セット
                        If Not IsNull(wKaigyou) Then
                            txt_Seriesa = wKaigyou
                        End If
                        '-----------------------------------------------

                    Case 16  'シリーズ(Y)
                        '-----------------------------------------------
                        If Not IsNull(wKaigyou) Then
                            ' The series title is stored as given, while its reading is narrowed
                            ' to half-width characters.
                            txt_Series_Y = StrConv(wKaigyou, VbStrConv.Narrow)
                        End If
                        '-----------------------------------------------

                End Select

            Next

            ' Values are placed by position, so this order must match tblDate's columns. txt_Kigou
            ' and txt_Kansatu are not set by this method and go in with whatever they already
            ' hold.
            tblDate.Rows.Add(ISBN_CHK, txt_BookNamea, txt_BookName_Y, txt_Authora, txt_Author_Y, txt_Publisha, txt_Year, txt_Cost,
                 txt_Seriesa, txt_Page, txt_Bunrui, txt_Kigou, txt_Matter, txt_Content, txt_Size, txt_Kansatu, txt_Chyuki, txt_Series_Y)

            ' AcceptChanges leaves the new row in the Unchanged state rather than Added.
            tblDate.AcceptChanges()
            JPNBookSearch_BookData2_ = True

            ' Clearing every field lets the next lookup start empty, since cases 8, 9 and 14
            ' append to existing text. Year and cost go back to DBNull.Value and the rest to empty
            ' strings.
            txt_ISBN = ""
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
        End If
    End Function

    ''' <summary>
    ''' Sends a blocking GET through the MSXML2.XMLHTTP COM object, where Open's third argument
    ''' False makes it synchronous, and returns the response body as text.
    ''' </summary>
    Public Function GetContents(ByVal Url As String) As String
        Dim XmlHttp As Object = CreateObject("MSXML2.XMLHTTP")
        XmlHttp.Open("GET", Url, False)
        XmlHttp.Send()
        Return XmlHttp.ResponseText
    End Function

    ''' <summary>
    ''' Returns the nodes selected by NodePath in a 1-based Collection. Text that fails to load
    ''' yields an empty Collection instead of an error, which lets the caller rely on Count alone.
    ''' </summary>
    Public Function GetNodes(ByVal NodePath As String, ByVal Xml As String) As Collection
        GetNodes = New Collection


        Dim Dom As Object = CreateObject("MSXML2.DOMDocument")
        If Not Dom.LoadXML(Xml) Then Exit Function

        ' SelectNodes runs from the document element, so an absolute path like the caller's is
        ' resolved from the root.
        For Each xNode As Object In Dom.DocumentElement.SelectNodes(NodePath)
            GetNodes.Add(xNode)
        Next xNode

    End Function

    ''' <summary>
    ''' Downloads the URL under a wait cursor and returns the body as text. After a reported failure
    ''' it returns an empty string, and when a WebException carries no response it returns Nothing.
    ''' </summary>
    Private Function GetWebClient(Url As String) As String
        Dim strResult As String = String.Empty

        Dim strResponse As String = String.Empty
        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                Dim handler As New System.Net.Http.HttpClientHandler()
                handler.Proxy = System.Net.WebRequest.DefaultWebProxy

                Using web As New System.Net.WebClient()

                    '文字コードを指定してデータを取得
                    Dim data As Byte() = web.DownloadData(Url)
                    ' The bytes are decoded as UTF-8 explicitly, so the result does not depend on
                    ' the encoding WebClient would pick.
                    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("UTF-8")

                    strResult = enc.GetString(data)

                End Using
            Catch ex As Exception
                If ex.GetType().Name = "WebException" Then

                    Dim ex2 As System.Net.WebException = DirectCast(ex, System.Net.WebException)
                    Dim WebRes As System.Net.HttpWebResponse = DirectCast(ex2.Response, System.Net.HttpWebResponse)

                    ' A WebException without a response returns Nothing before the message box, so
                    ' that case shows nothing to the user.
                    If WebRes Is Nothing Then Return Nothing

                    ' A 404 and every other status code reach the same message box below.
                    If WebRes.StatusCode = System.Net.HttpStatusCode.NotFound Then
                        '404

                    Else
                        '404以外は例外エラー

                    End If
                End If
                MessageBox.Show("エラーが発生しました" & System.Environment.NewLine & ex.Message,
                                "エラー",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        Finally
            ' Finally restores the cursor on every exit, including the early Return Nothing.
            Me.Cursor = Cursors.Default
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Enables the reading and series boxes, selects RadioButton1 and RadioButton7, and only then
    ''' calls rad_click, so it runs with those selections in place.
    ''' </summary>
    Private Sub rad_TRCUTF8_Click(sender As Object, e As EventArgs) Handles rad_TRCUTF8.Click
        txt_YomiBook.Enabled = True
        txt_Series.Enabled = True
        txt_YomiAuthor.Enabled = True

        RadioButton1.Checked = True
        RadioButton7.Checked = True
        Call rad_click()

    End Sub
    ''' <summary>
    ''' Plain holder for three strings that are set together through the constructor.
    ''' </summary>
    Public Class GakuSyuKenMeiTAG

        Public Property KEY As String
        Public Property TAG As String
        Public Property TXT As String

        Public Sub New(KEY As String,
                       TAG As String,
                       TXT As String)
            Me.KEY = KEY
            Me.TAG = TAG
            Me.TXT = TXT

        End Sub
    End Class

    ''' <summary>
    ''' Same shape as GakuSyuKenMeiTAG, with SEQ in place of TXT; SEQ is kept as a string, not a
    ''' number.
    ''' </summary>
    Public Class YuSenJuniTAG

        Property KEY As String
        Property TAG As String
        Property SEQ As String

        Public Sub New(KEY As String,
                       TAG As String,
                           SEQ As String)
            Me.KEY = KEY
            Me.TAG = TAG
            Me.SEQ = SEQ
        End Sub
    End Class

    Private Structure Nocs_TB
        Dim Nocs_Tag As String                                'タグ名称
        Dim Nocs_Name As String                               'タグ名称
        Dim Nocs_Type As String                               'タグタイプ
        Dim Nocs_IME As Integer                               'IMEモード
    End Structure

    Private Structure TRCD_TB                                 'ＴＲＣＤマスタ項目定義
        Dim TRCD_Name As String                               '日本語名称
        Dim TRCD_No As Long                                   '日本目録規則項番
        Dim TRCD_Type As String                               '項目タイプ
        Dim TRCD_Tag As String                                'ＭＡＲＣタグ
        Dim TRCD_Item As String                               'ＭＡＲＣ項目
    End Structure

    ''' <summary>
    ''' All three fields are strings, CDLen included, so any numeric use of it needs a conversion
    ''' first.
    ''' </summary>
    Private Structure Tag121C_Code
        Dim CDLen As String
        Dim Cd As String
        Dim Nm As String
    End Structure

End Class
