' Looks up one book in the NDL Search SRU interface by ISBN and turns the first bibliographic
' record returned into a new row of the form's tblDate table. JPNBookSearch_BookData2 first strips
' hyphens from the input and, by digit count, rebuilds the query text and txt_ISBN. It then
' fetches the response through GetWebClient and picks out dcndl:BibResource elements with
' GetNodes. Seventeen XPath expressions are read from the first record in turn, each feeding a
' form field or, for the last, the ISBN stored in the row; the txt_ fields serve as shared scratch
' state. After the row is added those fields are cleared, so the next call starts from blank
' fields unless this one found nothing.
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports System.Text.RegularExpressions


Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when a record was found and a row was added; an empty query or a response
    ''' with no BibResource element leaves the default False and adds nothing.
    ''' </summary>
    Private Function JPNBookSearch_BookData2(ByVal IN_BOOK_ISBN As String) As Boolean


        Dim strSQL As String = ""
        Dim strQuery As String = ""
        Dim Sql As New SqlConnection() '** ADO.NET SqlClient オブジェクト 
        Dim Command As New SqlCommand()
        Dim strWhere1 As String = ""
        Dim strWhere2 As String = ""
        Dim strWhere4 As String = ""
        Dim strWhere As String = ""

        ' strQuery is both the value sent as the isbn query term and, later, the first column of
        ' the new row; e.g. "4-12-345678-9" becomes "4123456789".
        strQuery = Replace(IN_BOOK_ISBN, "-", "")

        Dim strISBN1, strISBN2, strISBN3, strISBN4, strISBN5 As String

        ' The digit count picks the handling. 9 and 10 digits both yield groups of 1, 6 and 2
        ' digits, so a 10-digit ISBN loses its check digit here, while strQuery itself stays
        ' unhyphenated and complete.
        Select Case strQuery.Length
            Case 9
                strISBN1 = strQuery.Substring(0, 1)
                strISBN2 = strQuery.Substring(1, 6)
                strISBN3 = strQuery.Substring(7, 2)
                ' For "412345678" this builds "4-123456-78", which is padded with four and two "?"
                ' characters before being passed to MC.Str.ConvWhereCondition.
                IN_BOOK_ISBN = strISBN1 & "-" & strISBN2 & "-" & strISBN3
                strWhere1 = "????" & IN_BOOK_ISBN & "??"
                strWhere1 = "ISBN " & MC.Str.ConvWhereCondition(strWhere1, Nothing, Nothing)
                strWhere4 = strWhere1
            Case 10
                ' Overwritten four lines below; the hyphenated value is rebuilt from strQuery so
                ' hyphens in the input do not shift the groups, e.g. "4123456789" gives
                ' "4-123456-78".
                IN_BOOK_ISBN = IN_BOOK_ISBN.Substring(0, 9)
                strISBN1 = strQuery.Substring(0, 1)
                strISBN2 = strQuery.Substring(1, 6)
                strISBN3 = strQuery.Substring(7, 2)
                IN_BOOK_ISBN = strISBN1 & "-" & strISBN2 & "-" & strISBN3
                strWhere2 = "????" & IN_BOOK_ISBN & "??"
                strWhere2 = "ISBN " & MC.Str.ConvWhereCondition(strWhere2, Nothing, Nothing)
                strWhere4 = strWhere2
            Case 13
                ' A 13-digit value is split 3-1-6-2-1, so "9784123456789" becomes
                ' "978-4-123456-78-9"; unlike the other cases strQuery itself keeps these hyphens
                ' and is sent to the API that way.
                strISBN1 = strQuery.Substring(0, 3)
                strISBN2 = strQuery.Substring(3, 1)
                strISBN3 = strQuery.Substring(4, 6)
                strISBN4 = strQuery.Substring(10, 2)
                strISBN5 = strQuery.Substring(12, 1)
                strQuery = strISBN1 & "-" & strISBN2 & "-" & strISBN3 & "-" & strISBN4 & "-" & strISBN5
                strWhere4 = strQuery
            Case Else
                ' Any other length, including an empty input, is used as given; its hyphens are
                ' removed on the next step.
                strWhere4 = IN_BOOK_ISBN
        End Select

        ' A count of -1 removes every hyphen. For 9 and 10 digits the result still carries the
        ' "ISBN " prefix and whatever MC.Str.ConvWhereCondition returned; for 13 digits it is the
        ' bare digits again.
        strWhere4 = Replace(strWhere4, "-", "", 1, -1)

        ' txt_ISBN is filled here but is not part of the row added later; the row takes strQuery
        ' instead.
        txt_ISBN = strWhere4


        Dim xmlDoc As New XmlDocument()
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim l As Integer = 0
        Dim m As Integer = 0
        Dim n As Integer = 0
        Dim p As Integer = 0
        Dim q As Integer = 0
        Dim r As Integer = 0

        Dim strAPIURL As String
        Dim strValue As String
        Dim arrValue As Object

        ' Skipping the request on an empty query keeps the function's False result.
        If strQuery <> "" Then

            '## 2023_07_18 移行 - ADD - STR
            strAPIURL = System.Configuration.ConfigurationManager.AppSettings("NdlSearchUrl") & "/api/sru?operation=searchRetrieve&version=1.2&recordSchema=dcndl&onlyBib=true&recordPacking=xml"
            ' The quote characters and "=" are written pre-encoded as %22 and %3d, and the ISBN is
            ' inserted as it stands.
            strAPIURL = strAPIURL & "&query=isbn%3d%22" & strQuery & "%22"
            ' The dpid clause restricts the search to the iss-ndl-opac data provider.
            strAPIURL = strAPIURL & "%20AND%20dpid%3diss-ndl-opac"
            Debug.Print(strAPIURL)

            strValue = GetWebClient(strAPIURL)
            Debug.Print(strValue)

            ' Only the first element of this collection is read below (Collection indices start at
            ' 1), so further records for the same ISBN are ignored.
            Dim objCol As Collection = GetNodes("/searchRetrieveResponse/records/record/recordData/rdf:RDF/dcndl:BibResource", strValue)

            Debug.Print(objCol.Count)


            If objCol.Count > 0 Then

                ' Slot 0 is left unused so each index i from 1 to 17 matches the branch of the
                ' same number below; each entry is an XPath relative to a BibResource element.
                Dim arr_Data(17) As String 'インターネットからISBN検索を行った場合の取得データを定義

                arr_Data(1) = "dcterms:title"
                arr_Data(2) = "dc:creator"
                arr_Data(3) = "dcterms:publisher/foaf:Agent/foaf:name"
                arr_Data(4) = "dcterms:issued"
                arr_Data(5) = "dcterms:description"
                ' Entries 6 and 7 select the same subject URIs; the loop keeps only ndc9 URIs for
                ' pass 6 and only ndc10 URIs for pass 7.
                arr_Data(6) = "dcterms:subject/@rdf:resource"
                arr_Data(7) = "dcterms:subject/@rdf:resource"
                arr_Data(8) = "dcterms:creator//dcndl:transcription"
                arr_Data(9) = "dcterms:subject//rdf:value"
                arr_Data(10) = "dc:title//dcndl:transcription"
                arr_Data(11) = "dcterms:extent"
                arr_Data(12) = "dcterms:abstract"
                arr_Data(13) = "dcndl:price"
                arr_Data(14) = "dcndl:partInformation"
                arr_Data(15) = "dcndl:seriesTitle/rdf:Description/rdf:value"
                arr_Data(16) = "dcndl:seriesTitle/rdf:Description/dcndl:transcription"
                ' Only identifiers typed as ISBN are selected, which branch 17 relies on.
                arr_Data(17) = "dcterms:identifier[@rdf:datatype='http://ndl.go.jp/dcndl/terms/ISBN']"
                ' Late-bound VBScript regular expression created through COM, so its members are
                ' resolved only at run time.
                Dim objRegEx = CreateObject("VBScript.RegExp")
                objRegEx.Pattern = "http://id\.ndl\.go.jp/class/(.*)/(.*)"
                objRegEx.Global = True

                Dim qRegEx
                Dim flagContinue As Boolean

                For i = 1 To UBound(arr_Data)

                    arrValue = objCol(1).SelectNodes(arr_Data(i))

                    ' strAPIURL is reused from here on as the accumulator for the node texts of
                    ' the current field.
                    strAPIURL = ""

                    For Each oNode In arrValue
                        ' Multiple nodes are joined with line breaks, except when the text so far
                        ' is exactly the NDC conversion note, in which case the next node is
                        ' appended with no break.
                        If Len(strAPIURL) > 0 Then
                            If strAPIURL = "NDC（9版）はNDC（10版）を自動変換した値である。" Then
                            ElseIf strAPIURL = "NDC(9版)はNDC(10版)を自動変換した値である｡" Then
                            Else
                                strAPIURL = strAPIURL & vbCrLf
                            End If
                        End If

                        ' A node whose text matches the classification URI pattern is never
                        ' appended as raw text; it only contributes its class number through the
                        ' pass 6 or pass 7 check below, and any other scheme is dropped.
                        flagContinue = True

                        With objRegEx
                            qRegEx = .Execute(oNode.Text)
                            If qRegEx.Count > 0 Then
                                flagContinue = False

                                If (i = 6) And (qRegEx(0).SubMatches(0) = "ndc9") Then
                                    strAPIURL = strAPIURL & qRegEx(0).SubMatches(1)
                                ElseIf (i = 7) And (qRegEx(0).SubMatches(0) = "ndc10") Then
                                    strAPIURL = strAPIURL & qRegEx(0).SubMatches(1)
                                End If
                            End If
                        End With

                        If flagContinue = True Then
                            strAPIURL = strAPIURL & oNode.Text
                        End If
                    Next


                    Debug.Print(strAPIURL)

                    ' Each pass maps the joined text to one form field; branches 8, 9 and 14
                    ' append, so they depend on the fields having been cleared at the end of the
                    ' previous successful call.
                    If i = 1 Then
                        txt_BookNamea = strAPIURL

                    ElseIf i = 2 Then
                        Dim wk1 As String
                        ' Several creators become one 、-separated string, and commas inside names
                        ' become spaces, e.g. "夏目, 漱石" gives "夏目 漱石".
                        wk1 = strAPIURL.Replace(vbCrLf, "、")
                        wk1 = wk1.Replace(", ", " ")
                        wk1 = wk1.Replace("，", " ")
                        wk1 = wk1.Replace(",", " ")
                        txt_Authora = wk1

                    ElseIf i = 3 Then
                        txt_Publisha = strAPIURL.Replace(vbCrLf, "、")

                    ElseIf i = 4 Then
                        ' Keeps the first four characters of dcterms:issued, e.g. "2019.4" gives
                        ' "2019".
                        txt_Year = Mid(strAPIURL, 1, 4)

                    ElseIf i = 5 Then
                        If Not IsNull(strAPIURL) Then
                            Dim wk1 As String
                            wk1 = strAPIURL.Replace(vbCrLf, "、")
                            ' The NDC conversion note is removed in both its full-width and
                            ' half-width punctuation forms, with and without a leading 、.
                            wk1 = wk1.Replace("、NDC（9版）はNDC（10版）を自動変換した値である。", " ")
                            wk1 = wk1.Replace("、NDC(9版)はNDC(10版)を自動変換した値である｡", " ")
                            wk1 = wk1.Replace("NDC（9版）はNDC（10版）を自動変換した値である。", " ")
                            wk1 = wk1.Replace("NDC(9版)はNDC(10版)を自動変換した値である｡", " ")
                            wk1 = wk1.Replace(", ", " ")
                            wk1 = wk1.Replace("，", " ")
                            ' A description that is exactly "発売" is not stored; Narrow turns
                            ' full-width characters into half-width ones.
                            If wk1 <> "発売" Then
                                txt_Chyuki = StrConv(wk1, VbStrConv.Narrow)
                            End If
                        End If

                    ElseIf i = 6 Then
                        If Not IsNull(strAPIURL) Then
                            Dim wk1 As String
                            wk1 = strAPIURL
                            ' The class number is stored only if IsNumeric accepts it, and the
                            ' Regex then strips everything but digits and dots. Because pass 7
                            ' runs after pass 6, a numeric NDC 10 value replaces the NDC 9 one.
                            If IsNumeric(wk1) Then
                                wk1 = Regex.Replace(wk1, "[^0-9.]", "")
                                txt_Bunrui = wk1
                            End If
                        End If

                    ElseIf i = 7 Then
                        If Not IsNull(strAPIURL) Then
                            Dim wk1 As String
                            wk1 = strAPIURL
                            If IsNumeric(wk1) Then
                                wk1 = Regex.Replace(wk1, "[^0-9.]", "")
                                txt_Bunrui = wk1
                            End If
                        End If

                    ElseIf i = 8 Then
                        If Not IsNull(strAPIURL) Then
                            Dim wk1 As String
                            wk1 = strAPIURL.Replace(vbCrLf, "、")
                            wk1 = wk1.Replace(", ", " ")
                            wk1 = wk1.Replace("，", " ")
                            wk1 = wk1.Replace(",", " ")
                            ' Appends after two spaces to what txt_Author_Y already holds, then
                            ' trims, so an empty field gets no leading spaces.
                            txt_Author_Y = Trim(txt_Author_Y & "  " & StrConv(wk1, VbStrConv.Narrow))
                        End If
                    ElseIf i = 9 Then

                        If Not IsNull(strAPIURL) Then
                            txt_Matter = Trim(txt_Matter & " " & strAPIURL.Replace(vbCrLf, "、"))
                        End If

                    ElseIf i = 10 Then
                        If Not IsNull(strAPIURL) Then
                            txt_BookName_Y = StrConv(strAPIURL, VbStrConv.Narrow)
                        End If

                    ElseIf i = 11 Then
                        If Not IsNull(strAPIURL) Then
                            ' dcterms:extent is split at " ; " into pages and size, e.g. "239p ;
                            ' 19cm" gives txt_Page "239p" and txt_Size "19cm"; any parts after the
                            ' second are ignored.
                            arrValue = Split(strAPIURL, " ; ")
                            If UBound(arrValue) <> 0 Then
                                txt_Page = StrConv(arrValue(0), VbStrConv.Narrow)
                                Dim wk2 As String
                                wk2 = txt_Page
                                wk2 = wk2.Replace(", ", " ")
                                wk2 = wk2.Replace("，", " ")
                                txt_Page = wk2
                                txt_Size = StrConv(arrValue(1), VbStrConv.Narrow)
                            Else
                                ' A single part, which is also what an empty string yields, clears
                                ' both fields.
                                txt_Page = ""
                                txt_Size = ""
                            End If
                        Else
                            txt_Page = ""
                            txt_Size = ""
                        End If

                    ElseIf i = 12 Then
                        If Not IsNull(strAPIURL) Then
                            Dim wk1 As String
                            wk1 = strAPIURL.Replace(vbCrLf, "、")
                            txt_Content = wk1.Replace(",", "、")
                        End If

                    ElseIf i = 13 Then
                        If Not IsNull(strAPIURL) Then
                            Dim wk1 As String
                            wk1 = StrConv(strAPIURL, VbStrConv.Narrow)
                            ' e.g. "１，５００円" is narrowed to "1,500円" and then becomes "1500".
                            wk1 = Regex.Replace(wk1, "[^0-9.]", "")
                            txt_Cost = wk1
                        End If

                    ElseIf i = 14 Then
                        If Not IsNull(strAPIURL) Then
                            Dim wk1 As String
                            wk1 = strAPIURL.Replace(vbCrLf, "、")
                            If IsNull(txt_Content) Then
                                txt_Content = wk1.Replace(",", "、")
                            Else
                                ' Part information is appended to the abstract text after a "／ "
                                ' separator.
                                txt_Content = txt_Content & "／ " & wk1.Replace(",", "、")
                            End If
                        End If

                    ElseIf i = 15 Then
                        If Not IsNull(strAPIURL) Then
                            txt_Seriesa = strAPIURL
                        End If

                    ElseIf i = 16 Then
                        If Not IsNull(strAPIURL) Then
                            txt_Series_Y = StrConv(strAPIURL, VbStrConv.Narrow)
                        End If

                    ElseIf i = 17 Then
                        If Not IsNull(strAPIURL) Then
                            Dim wk1 As String
                            wk1 = strAPIURL.Replace(vbCrLf, "、")
                            ' Only ISBN identifiers are selected. Several are joined by line breaks,
                            ' turned into 、 and split, so only the last one is used.
                            arrValue = Split(wk1, "、")
                            Dim intIndex As Integer
                            intIndex = UBound(arrValue)
                            ' Hyphens are removed so the length test counts digits only.
                            wk1 = arrValue(intIndex).Replace("-", "")

                            ' Only a value longer than nine characters replaces strQuery, so the
                            ' row can carry a full ISBN from the record when a 9-digit value was
                            ' searched; otherwise it keeps the query value, which for 13-digit
                            ' input is hyphenated.
                            If Len(wk1) > 9 Then
                                strQuery = wk1
                            End If
                        End If

                    End If

                Next

                ' The 18 values follow the column order of tblDate, with strQuery first; txt_Kigou
                ' and txt_Kansatu are not set in this method and are passed as they stand.
                Call tblDate.Rows.Add(strQuery, txt_BookNamea, txt_BookName_Y, txt_Authora, txt_Author_Y, txt_Publisha, txt_Year, txt_Cost, txt_Seriesa, txt_Page, txt_Bunrui, txt_Kigou, txt_Matter, txt_Content, txt_Size, txt_Kansatu, txt_Chyuki, txt_Series_Y) ' 追記した行
                ' AcceptChanges marks the new row as unchanged rather than added.
                tblDate.AcceptChanges() ' 追記
                JPNBookSearch_BookData2 = True

                ' Every field is reset once the row is stored so that appended fields do not carry
                ' text into the next record; year and price get DBNull.Value instead of an empty
                ' string.
                txt_ISBN = "" 'en
                txt_Author_Y = "" 'en 著者名
                txt_Matter = "" 'hi 内容
                txt_Cost = DBNull.Value 'hi 定価
                txt_Page = "" '参照ページ
                txt_Size = "" 'hi サイズ
                txt_Content = "" '内容
                txt_BookNamea = "" 'jp1 書名
                txt_Authora = "" 'jp1 著者名
                txt_Publisha = "" 'jp1 出版社
                txt_Bunrui = "" 'jp1 分類番号
                txt_Baitai = "" 'jp1 媒体種別
                txt_Year = DBNull.Value 'jp1 出版年月
                txt_Seriesa = "" 'jp1 叢書
                txt_BookName_Y = "" 'en 書名
                txt_Series_Y = "" '叢書名
                txt_ISBN = "" 'en ISBN
                txt_Kigou = "" '記号
                txt_Kansatu = "" '冊数（数量）
                txt_Fuki = "" '付記
                txt_Chyuki = "" '注記

            End If

        End If

    End Function

End Class
