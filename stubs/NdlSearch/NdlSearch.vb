' 代替：国立国会図書館サーチ（NDLサーチ、https://ndlsearch.ndl.go.jp）の検索 API。
'   /api/sru        … SRU searchRetrieve（query=isbn="…" AND dpid=…）に dcndl 形式（rdf:RDF/dcndl:BibResource）で答える
'   /api/opensearch … title / creator / publisher / any / dpid の条件に RSS 2.0（dc・dcndl 要素つき）で答える
' コマンドラインで指定されたポートで 127.0.0.1 に待ち受け、埋め込みの目録（Catalogue.xml）から要求ごとに答えを組み立てる。
' 起動：mono NdlSearch.exe <ポート>
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Module NdlSearch

    '応答に使う接頭辞と名前空間
    Private ReadOnly Ns As New Dictionary(Of String, String) From {
        {"rdf", "http://www.w3.org/1999/02/22-rdf-syntax-ns#"},
        {"rdfs", "http://www.w3.org/2000/01/rdf-schema#"},
        {"dc", "http://purl.org/dc/elements/1.1/"},
        {"dcterms", "http://purl.org/dc/terms/"},
        {"dcndl", "http://ndl.go.jp/dcndl/terms/"},
        {"foaf", "http://xmlns.com/foaf/0.1/"},
        {"xsi", "http://www.w3.org/2001/XMLSchema-instance"},
        {"openSearch", "http://a9.com/-/spec/opensearchrss/1.0/"}}
    Private Const SRW As String = "http://www.loc.gov/zing/srw/"
    Private Const XMLNS As String = "http://www.w3.org/2000/xmlns/"

    '目録の書誌（book 要素）
    Private Books As List(Of XmlElement)

    Sub Main(ByVal args() As String)
        Dim port As Integer = CInt(args(0))

        Dim catalogue As New XmlDocument
        Using st As Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Catalogue.xml")
            catalogue.Load(st)
        End Using
        Books = catalogue.DocumentElement.SelectNodes("book").Cast(Of XmlElement)().ToList()

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        '待受開始の知らせ（起動した側はこの一行を待つ）
        Console.WriteLine("NDLサーチ代替 http://127.0.0.1:" & port & "/ 待受中（目録 " & Books.Count & " 件）")

        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Answer(ctx)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
                ctx.Response.StatusCode = 500
            End Try
            ctx.Response.Close()
        Loop
    End Sub

    '一つの要求に答える
    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim raw As String = ctx.Request.RawUrl
        Dim path As String = raw
        Dim query As String = ""
        If raw.IndexOf("?"c) >= 0 Then
            path = raw.Substring(0, raw.IndexOf("?"c))
            query = raw.Substring(raw.IndexOf("?"c) + 1)
        End If
        Dim prms As List(Of KeyValuePair(Of String, String)) = ParseQuery(query)
        Dim baseUrl As String = "http://" & ctx.Request.Url.Authority

        Dim body As Byte()
        Select Case path
            Case "/api/sru"
                body = Sru(prms, baseUrl)
                ctx.Response.ContentType = "application/xml; charset=UTF-8"
            Case "/api/opensearch"
                body = OpenSearch(prms, baseUrl)
                ctx.Response.ContentType = "application/rss+xml; charset=UTF-8"
            Case Else
                ctx.Response.StatusCode = 404
                Exit Sub
        End Select
        ctx.Response.ContentLength64 = body.Length
        ctx.Response.OutputStream.Write(body, 0, body.Length)
    End Sub

    '問い合わせ文字列を名前と値の組に分ける（同じ名前が何度あってもよい）
    Private Function ParseQuery(ByVal query As String) As List(Of KeyValuePair(Of String, String))
        Dim list As New List(Of KeyValuePair(Of String, String))
        For Each part As String In query.Split("&"c)
            If part = "" Then Continue For
            Dim eq As Integer = part.IndexOf("="c)
            Dim k As String = If(eq < 0, part, part.Substring(0, eq))
            Dim v As String = If(eq < 0, "", part.Substring(eq + 1))
            list.Add(New KeyValuePair(Of String, String)(Unescape(k), Unescape(v)))
        Next
        Return list
    End Function

    Private Function Unescape(ByVal s As String) As String
        Return Uri.UnescapeDataString(s.Replace("+", " "))
    End Function

#Region "SRU（ISBN 検索）"
    ''' <summary>
    ''' query の isbn="…"（ハイフンの有無、10 桁・13 桁を問わない）と dpid=…（空白区切りのいずれか）に
    ''' 合う書誌を dcndl 形式で返す。合うものがなければ records なし。
    ''' </summary>
    Private Function Sru(ByVal prms As List(Of KeyValuePair(Of String, String)), ByVal baseUrl As String) As Byte()
        Dim query As String = prms.Where(Function(p) p.Key = "query").Select(Function(p) p.Value).FirstOrDefault()
        If query Is Nothing Then query = ""
        ' Only the isbn and dpid clauses of the query are read. Other indexes that the real SRU
        ' accepts, such as title, are ignored, so a query without a usable ISBN returns no
        ' records.
        Dim isbn As String = Isbn13(Regex.Match(query, "isbn\s*=\s*""?([0-9Xx\- ]*)""?", RegexOptions.IgnoreCase).Groups(1).Value)
        Dim dpid As String = Regex.Match(query, "dpid\s*=\s*""?(.*?)""?\s*(\sAND\s|$)", RegexOptions.IgnoreCase).Groups(1).Value

        Dim hits As List(Of XmlElement) = Books.Where(Function(b) isbn <> "" AndAlso Isbn13(b.GetAttribute("isbn")) = isbn AndAlso InDpid(b, dpid)).ToList()

        Return WriteXml(Sub(w)
                            w.WriteStartElement("searchRetrieveResponse", SRW)
                            w.WriteElementString("version", SRW, "1.2")
                            w.WriteElementString("numberOfRecords", SRW, CStr(hits.Count))
                            ' Every hit goes out in one response and nextRecordPosition is fixed
                            ' at 0. The startRecord and maximumRecords parameters, which the real
                            ' service uses for paging, are never read.
                            w.WriteElementString("nextRecordPosition", SRW, "0")
                            If hits.Count > 0 Then
                                w.WriteStartElement("records", SRW)
                                For i As Integer = 0 To hits.Count - 1
                                    w.WriteStartElement("record", SRW)
                                    w.WriteElementString("recordSchema", SRW, "dcndl")
                                    w.WriteElementString("recordPacking", SRW, "xml")
                                    w.WriteStartElement("recordData", SRW)
                                    Open(w, "rdf:RDF")
                                    For Each prefix As String In {"dcterms", "dc", "dcndl", "foaf"}
                                        w.WriteAttributeString("xmlns", prefix, XMLNS, Ns(prefix))
                                    Next
                                    WriteBibResource(w, hits(i), baseUrl)
                                    w.WriteEndElement()
                                    w.WriteEndElement()
                                    w.WriteElementString("recordPosition", SRW, CStr(i + 1))
                                    w.WriteEndElement()
                                Next
                                w.WriteEndElement()
                            End If
                            w.WriteEndElement()
                        End Sub)
    End Function

    '一冊の dcndl:BibResource
    Private Sub WriteBibResource(ByVal w As XmlWriter, ByVal b As XmlElement, ByVal baseUrl As String)
        Open(w, "dcndl:BibResource")
        Attr(w, "rdf:about", baseUrl & "/books/" & BookId(b))
        Leaf(w, "dcterms:identifier", b.GetAttribute("jpno"), "rdf:datatype", Ns("dcndl") & "JPNO")
        Leaf(w, "dcterms:identifier", b.GetAttribute("isbn"), "rdf:datatype", Ns("dcndl") & "ISBN")
        Leaf(w, "dcterms:title", Field(b, "title"))
        Described(w, "dc:title", Field(b, "title"), Reading(b, "title"))
        Described(w, "dcndl:seriesTitle", Field(b, "series"), Reading(b, "series"))
        For Each c As XmlElement In b.SelectNodes("creator")
            Open(w, "dcterms:creator")
            Open(w, "foaf:Agent")
            Leaf(w, "foaf:name", c.InnerText)
            Leaf(w, "dcndl:transcription", c.GetAttribute("reading"))
            w.WriteEndElement()
            w.WriteEndElement()
        Next
        '責任表示（名前を続けて書き、役割を添える）
        For Each c As XmlElement In b.SelectNodes("creator")
            Leaf(w, "dc:creator", c.InnerText.Replace(", ", "") & " " & c.GetAttribute("role"))
        Next
        Open(w, "dcterms:publisher")
        Open(w, "foaf:Agent")
        Leaf(w, "foaf:name", Field(b, "publisher"))
        Leaf(w, "dcndl:transcription", Reading(b, "publisher"))
        w.WriteEndElement()
        w.WriteEndElement()
        Leaf(w, "dcterms:date", Field(b, "issued"))
        Leaf(w, "dcterms:issued", W3cdtf(Field(b, "issued")), "rdf:datatype", Ns("dcterms") & "W3CDTF")
        Leaf(w, "dcndl:price", Field(b, "price"))
        Leaf(w, "dcterms:extent", Field(b, "extent"))
        For Each s As XmlElement In b.SelectNodes("subject")
            If s.InnerText.Length = 1 Then
                Leaf(w, "dc:subject", s.InnerText)
            Else
                Described(w, "dcterms:subject", s.InnerText, "")
            End If
        Next
        For Each ndc As String In {"ndc9", "ndc10"}
            If Field(b, ndc) <> "" Then
                Open(w, "dcterms:subject")
                Attr(w, "rdf:resource", "http://id.ndl.go.jp/class/" & ndc & "/" & Field(b, ndc))
                w.WriteEndElement()
            End If
        Next
        Leaf(w, "dcterms:language", "jpn", "rdf:datatype", Ns("dcterms") & "ISO639-2")
        For Each d As XmlElement In b.SelectNodes("description")
            Leaf(w, "dcterms:description", d.InnerText)
        Next
        Leaf(w, "dcterms:abstract", Field(b, "abstract"))
        w.WriteEndElement()
    End Sub

    '値と読みを rdf:Description に包む（値がなければ書かない）
    Private Sub Described(ByVal w As XmlWriter, ByVal qname As String, ByVal value As String, ByVal reading As String)
        If value = "" Then Exit Sub
        Open(w, qname)
        Open(w, "rdf:Description")
        Leaf(w, "rdf:value", value)
        Leaf(w, "dcndl:transcription", reading)
        w.WriteEndElement()
        w.WriteEndElement()
    End Sub
#End Region

#Region "OpenSearch（書名・著者名・出版社などの検索）"
    ''' <summary>
    ''' 与えられた条件（title, creator, publisher, any, dpid。同じ名前が複数あればそのすべて）に合う書誌を
    ''' 一冊ずつ item にして返す。
    ''' </summary>
    Private Function OpenSearch(ByVal prms As List(Of KeyValuePair(Of String, String)), ByVal baseUrl As String) As Byte()
        Dim hits As List(Of XmlElement) = Books.Where(Function(b) prms.All(Function(p) Matches(b, p.Key, p.Value))).ToList()
        Dim conditions As String = String.Join(" ", prms.Select(Function(p) p.Key & "=" & p.Value))

        Return WriteXml(Sub(w)
                            w.WriteStartElement("rss")
                            w.WriteAttributeString("version", "2.0")
                            For Each prefix As String In {"dc", "dcndl", "dcterms", "rdf", "rdfs", "xsi", "openSearch"}
                                w.WriteAttributeString("xmlns", prefix, XMLNS, Ns(prefix))
                            Next
                            w.WriteStartElement("channel")
                            w.WriteElementString("title", conditions & " - 国立国会図書館サーチ OpenSearch（代替）")
                            w.WriteElementString("link", baseUrl & "/api/opensearch")
                            w.WriteElementString("description", "Search results for " & conditions)
                            w.WriteElementString("language", "ja")
                            ' startIndex is fixed at 1 and itemsPerPage equals the total, because
                            ' every hit is listed at once.
                            Leaf(w, "openSearch:totalResults", CStr(hits.Count))
                            Leaf(w, "openSearch:startIndex", "1")
                            Leaf(w, "openSearch:itemsPerPage", CStr(hits.Count))
                            For Each b As XmlElement In hits
                                WriteItem(w, b, baseUrl)
                            Next
                            w.WriteEndElement()
                            w.WriteEndElement()
                        End Sub)
    End Function

    '一冊の item
    Private Sub WriteItem(ByVal w As XmlWriter, ByVal b As XmlElement, ByVal baseUrl As String)
        Dim link As String = baseUrl & "/books/" & BookId(b)
        w.WriteStartElement("item")
        w.WriteElementString("title", Field(b, "title"))
        w.WriteElementString("link", link)
        w.WriteElementString("category", "図書")
        w.WriteStartElement("guid")
        w.WriteAttributeString("isPermaLink", "true")
        w.WriteString(link)
        w.WriteEndElement()
        Leaf(w, "dc:title", Field(b, "title"))
        Leaf(w, "dcndl:titleTranscription", Reading(b, "title"))
        For Each c As XmlElement In b.SelectNodes("creator")
            Leaf(w, "dc:creator", c.InnerText)
        Next
        For Each c As XmlElement In b.SelectNodes("creator")
            Leaf(w, "dcndl:creatorTranscription", c.GetAttribute("reading"))
        Next
        Leaf(w, "dcndl:seriesTitle", Field(b, "series"))
        Leaf(w, "dcndl:seriesTitleTranscription", Reading(b, "series"))
        Leaf(w, "dc:publisher", Field(b, "publisher"))
        Leaf(w, "dc:date", Left(Field(b, "issued"), 4))
        Leaf(w, "dcterms:issued", W3cdtf(Field(b, "issued")), "xsi:type", "dcterms:W3CDTF")
        Leaf(w, "dcndl:price", Field(b, "price"))
        Leaf(w, "dc:extent", Field(b, "extent"))
        Leaf(w, "dc:identifier", b.GetAttribute("isbn"), "xsi:type", "dcndl:ISBN")
        Leaf(w, "dc:identifier", b.GetAttribute("jpno"), "xsi:type", "dcndl:JPNO")
        For Each s As XmlElement In b.SelectNodes("subject")
            Leaf(w, "dc:subject", s.InnerText)
        Next
        Leaf(w, "dc:subject", Field(b, "ndc9"), "xsi:type", "dcndl:NDC9")
        Leaf(w, "dc:subject", Field(b, "ndc10"), "xsi:type", "dcndl:NDC10")
        For Each d As XmlElement In b.SelectNodes("description")
            Leaf(w, "dc:description", d.InnerText)
        Next
        Open(w, "rdfs:seeAlso")
        Attr(w, "rdf:resource", link)
        w.WriteEndElement()
        w.WriteEndElement()
    End Sub

    '一つの条件に合うか（値は空白で区切った語のすべてを含むこと）
    Private Function Matches(ByVal b As XmlElement, ByVal key As String, ByVal value As String) As Boolean
        Dim texts As String()
        Select Case key
            Case "title"
                texts = {Field(b, "title"), Reading(b, "title")}
            Case "creator"
                texts = b.SelectNodes("creator/text() | creator/@reading").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray()
            Case "publisher"
                texts = {Field(b, "publisher"), Reading(b, "publisher")}
            Case "any"
                texts = b.SelectNodes(".//text() | .//@reading | @isbn").Cast(Of XmlNode)().Select(Function(n) n.Value).ToArray()
            Case "dpid"
                Return InDpid(b, value)
            ' Keys such as cnt and idx, which the real service uses to limit and page results,
            ' match every book here.
            Case Else
                '件数・位置などの指定は絞り込みに使わない
                Return True
        End Select
        Return value.Split({" "c, "　"c}, StringSplitOptions.RemoveEmptyEntries).All(
            Function(word) texts.Any(Function(t) Fold(t).Contains(Fold(word))))
    End Function

    ''' <summary>
    ''' 照合用に文字をそろえる：全角・半角の統一（NFKC）、ひらがなをカタカナに、英字を大文字に、
    ''' 空白と区切り（, 、 ・）を除く。
    ''' </summary>
    Private Function Fold(ByVal s As String) As String
        Dim sb As New StringBuilder
        For Each ch As Char In s.Normalize(NormalizationForm.FormKC).ToUpperInvariant()
            If ch >= "ぁ"c AndAlso ch <= "ゖ"c Then
                sb.Append(ChrW(AscW(ch) + &H60))
            ElseIf Not Char.IsWhiteSpace(ch) AndAlso ",、・".IndexOf(ch) < 0 Then
                sb.Append(ch)
            End If
        Next
        Return sb.ToString()
    End Function
#End Region

#Region "共通"
    'dpid の指定（空白区切りのいずれか。指定がなければすべて）に入るか
    Private Function InDpid(ByVal b As XmlElement, ByVal dpid As String) As Boolean
        Dim ids As String() = dpid.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Return ids.Length = 0 OrElse ids.Contains(b.GetAttribute("dpid"))
    End Function

    ''' <summary>
    ''' ISBN を 13 桁の数字だけにそろえる。10 桁は 978 を前に付けてチェックデジットを付け直す。
    ''' それ以外の形は ""。
    ''' </summary>
    Private Function Isbn13(ByVal isbn As String) As String
        Dim s As String = isbn.Replace("-", "").Replace(" ", "").ToUpperInvariant()
        If s.Length = 13 AndAlso s.All(AddressOf Char.IsDigit) Then Return s
        If s.Length = 10 AndAlso s.Substring(0, 9).All(AddressOf Char.IsDigit) AndAlso (Char.IsDigit(s(9)) OrElse s(9) = "X"c) Then
            Dim body As String = "978" & s.Substring(0, 9)
            Dim sum As Integer = 0
            For i As Integer = 0 To 11
                sum += CInt(body.Substring(i, 1)) * If(i Mod 2 = 0, 1, 3)
            Next
            Return body & CStr((10 - sum Mod 10) Mod 10)
        End If
        Return ""
    End Function

    '書誌の ID（詳細ページの URL に使う）
    Private Function BookId(ByVal b As XmlElement) As String
        Return "R100000002-I" & Isbn13(b.GetAttribute("isbn"))
    End Function

    '出版年月 2018.4 → 2018-04
    Private Function W3cdtf(ByVal issued As String) As String
        Dim p As String() = issued.Split("."c)
        If p.Length < 2 Then Return issued
        Return p(0) & "-" & p(1).PadLeft(2, "0"c)
    End Function

    Private Function Field(ByVal b As XmlElement, ByVal name As String) As String
        Return If(b(name) Is Nothing, "", b(name).InnerText)
    End Function

    Private Function Reading(ByVal b As XmlElement, ByVal name As String) As String
        Return If(b(name) Is Nothing, "", b(name).GetAttribute("reading"))
    End Function

    '接頭辞つきの名前で要素を開く
    Private Sub Open(ByVal w As XmlWriter, ByVal qname As String)
        Dim p As String() = qname.Split(":"c)
        w.WriteStartElement(p(0), p(1), Ns(p(0)))
    End Sub

    Private Sub Attr(ByVal w As XmlWriter, ByVal qname As String, ByVal value As String)
        Dim p As String() = qname.Split(":"c)
        w.WriteAttributeString(p(0), p(1), Ns(p(0)), value)
    End Sub

    '値のある要素を一つ書く（値が空なら書かない）
    Private Sub Leaf(ByVal w As XmlWriter, ByVal qname As String, ByVal text As String, Optional ByVal attrName As String = Nothing, Optional ByVal attrValue As String = Nothing)
        If text = "" Then Exit Sub
        Open(w, qname)
        If attrName IsNot Nothing Then Attr(w, attrName, attrValue)
        w.WriteString(text)
        w.WriteEndElement()
    End Sub

    Private Function WriteXml(ByVal body As Action(Of XmlWriter)) As Byte()
        Using ms As New MemoryStream
            Using w As XmlWriter = XmlWriter.Create(ms, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False), .Indent = True})
                w.WriteStartDocument()
                body(w)
                w.WriteEndDocument()
            End Using
            Return ms.ToArray()
        End Using
    End Function
#End Region

End Module
