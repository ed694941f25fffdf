Imports System.Configuration
Imports System.IO

''' <summary>
''' 書誌データ検索の NDLサーチ（rad_JPN）：テストが起動した NDLサーチの代替サーバー（stubs/NdlSearch、
''' 目録は stubs/NdlSearch/Catalogue.xml）に対して、受入画面から開いた書誌データ検索画面で検索する
''' </summary>
Public Class NdlSearchTests
    Implements IClassFixture(Of NdlSearchServer)

    '受入画面から書誌検索を開き、NDLサーチを選んで act を実行する。after は閉じた後の受入画面で
    Private Shared Sub WithNdlSearch(act As Action(Of frm_122_Syosi), Optional after As Action(Of frm_12_Ukeire) = Nothing)
        Dim ukeire = ShowIntake()
        Try
            WithDialog(Of frm_122_Syosi)(Sub() ukeire.btn_Syosi.PerformClick(),
                Sub(dlg)
                    ' rad_JPN is clicked before act, so every search inside act goes to the NDL
                    ' search source.
                    dlg.rad_JPN.PerformClick()
                    act(dlg)
                End Sub)
            ' after runs only once the dialog has closed, so it sees whatever copy wrote into the
            ' intake form.
            If after IsNot Nothing Then after(ukeire)
        Finally
            ' Disposed in Finally, so a failing assertion in act or after still releases the form.
            ukeire.Dispose()
        End Try
    End Sub

    '条件を入れて検索開始を押す
    Private Shared Sub Search(dlg As frm_122_Syosi, Optional isbn As String = "", Optional title As String = "", Optional reading As String = "",
                              Optional series As String = "", Optional author As String = "", Optional publisher As String = "")
        ' Every criterion is assigned, empty ones included, so one call fully defines the search
        ' before Btn_Kensaku is pressed.
        dlg.txt_No.Text = isbn
        dlg.txt_BookName.Text = title
        dlg.txt_YomiBook.Text = reading
        dlg.txt_Series.Text = series
        dlg.txt_Author.Text = author
        dlg.txt_Publish.Text = publisher
        dlg.Btn_Kensaku.PerformClick()
    End Sub

    'ISBN で検索すると、目録のその一冊が一行に詳細つきで出る（SRU、dcndl）
    <Fact>
    Public Sub IsbnSearch_ShowsTheBookInOneRowWithItsDetails()
        Using answerer As New MessageBoxAnswerer()
            WithNdlSearch(Sub(dlg)
                              Search(dlg, isbn:="9784873991016")
                              ' No message box text may be recorded for an ISBN hit.
                              Assert.Empty(answerer.Texts)
                              Assert.Equal(1, dlg.tblDate.Rows.Count)
                              Dim r As DataRow = dlg.tblDate.Rows(0)
                              Assert.Equal("9784873991016", r("ISBN"))
                              Assert.Equal("ロボットのひみつ", r("書名"))
                              ' Readings are kept as half-width katakana with spaces between
                              ' words.
                              Assert.Equal("ﾛﾎﾞｯﾄ ﾉ ﾋﾐﾂ", r("書名ふりがな"))
                              Assert.Equal("青山みどり 文", r("著者名"))
                              Assert.Equal("ｱｵﾔﾏ ﾐﾄﾞﾘ", r("著者名ふりがな"))
                              Assert.Equal("あおぞら出版", r("出版社"))
                              ' Assert.Equal on Object compares boxed values with Equals, so 出版年
                              ' must hold an Integer and 価格 a Long, not text.
                              Assert.Equal(2020, r("出版年"))
                              Assert.Equal(2800L, r("価格"))
                              Assert.Equal("しらべるずかん", r("叢書名等"))
                              Assert.Equal("ｼﾗﾍﾞﾙ ｽﾞｶﾝ", r("叢書名等かな"))
                              Assert.Equal("63p", r("頁数"))
                              Assert.Equal("29cm", r("判型"))
                              Assert.Equal("548.3", r("分類記号"))   'ndc9 の 548 より ndc10
                              Assert.Equal("ロボット", r("件名"))
                              Assert.Equal("ロボットが動くしくみを、写真と図でわかりやすく説明する。", r("内容"))
                              Assert.Equal("索引あり", r("付記事項"))
                              ' A single result gives the caption [ 1 / 1 ] and enables copy.
                              Assert.Equal("検索結果　-　[ 1 / 1 ]", dlg.Grid_Date.CaptionText)
                              Assert.True(dlg.btn_copy.Enabled)
                          End Sub)
        End Using
    End Sub

    'ハイフンつき 10 桁の ISBN も 13 桁と同じ一冊。目録にないものは空の一覧、
    'iss-ndl-opac にないものは iss-yunika を加えた二度目の問い合わせで見つかる
    <Theory>
    <InlineData("4-87399-101-3", "ロボットのひみつ", "9784873991016")>
    <InlineData("9784910123035", "ぐるぐるめいろ", "9784910123035")>
    <InlineData("9784000000002", "", "")>
    Public Sub IsbnSearch_FindsTheBookWhateverTheIsbnForm(isbn As String, expectedTitle As String, expectedIsbn As String)
        ' The cases are a hyphenated 10-digit form of ロボットのひみつ's ISBN, a 13-digit ISBN, and one
        ' absent from the catalogue that must give an empty list.
        Using answerer As New MessageBoxAnswerer()
            WithNdlSearch(Sub(dlg)
                              Search(dlg, isbn:=isbn)
                              ' Even the miss shows no message here, unlike a text search with no
                              ' match.
                              Assert.Empty(answerer.Texts)
                              Assert.Equal(expectedTitle, Titles(dlg))
                              ' Hyphens are removed before comparing, so the stored ISBN may be
                              ' written with or without them.
                              If expectedIsbn <> "" Then Assert.Equal(expectedIsbn, CStr(dlg.tblDate.Rows(0)("ISBN")).Replace("-", ""))
                              ' Copy is enabled exactly when a title was found.
                              Assert.Equal(expectedTitle <> "", dlg.btn_copy.Enabled)
                          End Sub)
        End Using
    End Sub

    '書名と著者名で検索すると、合う本がすべて詳細つきで出る（OpenSearch、RSS）。選んだ行をコピーで受入画面へ
    <Fact>
    Public Sub TextSearch_ShowsEveryMatchingBookAndCopiesTheChosenOne()
        Using answerer As New MessageBoxAnswerer()
            WithNdlSearch(Sub(dlg)
                              Search(dlg, title:="もり", author:="山川")
                              Assert.Empty(answerer.Texts)
                              ' Both books matching title もり and author 山川 appear, in this order.
                              Assert.Equal("もりのおくりもの|もりのおんがくかい", Titles(dlg))
                              Dim r As DataRow = dlg.tblDate.Rows(RowOf(dlg, "もりのおくりもの"))
                              Assert.Equal("9784910123011", r("ISBN"))
                              Assert.Equal("ﾓﾘ ﾉ ｵｸﾘﾓﾉ", r("書名ふりがな"))
                              ' Several authors are joined with " / ", and their readings follow
                              ' in the same order.
                              Assert.Equal("山川 はるか / 木下 太郎", r("著者名"))
                              Assert.Equal("ﾔﾏｶﾜ ﾊﾙｶ / ｷﾉｼﾀ ﾀﾛｳ", r("著者名ふりがな"))
                              Assert.Equal("みどりの森書房", r("出版社"))
                              Assert.Equal(2018, r("出版年"))
                              Assert.Equal(1400L, r("価格"))
                              Assert.Equal("もりのえほん", r("叢書名等"))
                              Assert.Equal("ﾓﾘ ﾉ ｴﾎﾝ", r("叢書名等かな"))
                              Assert.Equal("32p", r("頁数"))
                              Assert.Equal("27cm", r("判型"))
                              Assert.Equal("726.6", r("分類記号"))
                              Assert.Equal("読み聞かせ：4歳から", r("付記事項"))
                              Assert.Equal("検索結果　-　[ 1 / 2 ]", dlg.Grid_Date.CaptionText)

                              ' Selecting the second row before copy makes the intake fields
                              ' checked below come from もりのおんがくかい, not the first result.
                              dlg.Grid_Date.CurrentCell = New DataGridCell(RowOf(dlg, "もりのおんがくかい"), 1)
                              dlg.btn_copy.PerformClick()
                              Assert.False(dlg.Visible)
                          End Sub,
                          Sub(ukeire)
                              Assert.Equal("9784910123028", ukeire.txt_ISBN.Text)
                              Assert.Equal("もりのおんがくかい", ukeire.txt_BookName.Text)
                              Assert.Equal("みどりの森書房", ukeire.cmb_Publish.Text)
                              Assert.Equal("2019", ukeire.txt_Year.Text)
                              Assert.Equal("1500", ukeire.txt_Cost.Text)
                              Assert.Equal("27cm", ukeire.txt_Size.Text)
                              Assert.Equal("726.6", ukeire.txt_Bunrui.Text)
                          End Sub)
        End Using
    End Sub

    '該当なしはメッセージを出し、一覧は空
    <Fact>
    Public Sub TextSearch_NoMatch_ShowsMessage()
        Using answerer As New MessageBoxAnswerer()
            WithNdlSearch(Sub(dlg)
                              Search(dlg, title:="そらとぶくじら")
                              ' The no-match message is the only box shown, and the result table
                              ' is left empty.
                              Assert.Equal({"該当する書誌データが存在しません。"}, answerer.Texts)
                              Assert.Equal(0, dlg.tblDate.Rows.Count)
                          End Sub)
        End Using
    End Sub

    'サービスが返した本のうち、書名・書名ふりがな・叢書名に入力どおりの文字を含むものだけが残る
    '（サービスはかな・全角半角を区別せず、ふりがなと叢書名は全項目の any で探す）。著者名・出版社では絞らない
    <Theory>
    <InlineData("モリ", "", "", "", "", "モリーのたんけん")>
    <InlineData("", "ﾓﾘ", "", "", "", "もりのおくりもの|もりのおんがくかい|モリーのたんけん")>
    <InlineData("", "", "もりのえほん", "", "", "もりのおくりもの|もりのおんがくかい")>
    <InlineData("", "", "", "あおやま", "あおぞら出版", "うちゅうのふしぎ|ロボットのひみつ")>
    Public Sub TextSearch_KeepsOnlyRowsContainingTheTypedText(title As String, reading As String, series As String, author As String, publisher As String, expected As String)
        ' Katakana モリ keeps only the katakana title, half-width ﾓﾘ matches all three by reading,
        ' the series name keeps its two books, and the last case keeps two titles with no
        ' title-side text typed.
        Using answerer As New MessageBoxAnswerer()
            WithNdlSearch(Sub(dlg)
                              Search(dlg, title:=title, reading:=reading, series:=series, author:=author, publisher:=publisher)
                              Assert.Empty(answerer.Texts)
                              Assert.Equal(expected, Titles(dlg))
                          End Sub)
        End Using
    End Sub

End Class

''' <summary>
''' テスト用：NDLサーチの代替サーバー（テストの出力にある NdlSearch.exe）を、テストの設定 NdlSearchUrl が
''' 指す 127.0.0.1 のポートで起動し、テストが済めば止める
''' </summary>
Public Class NdlSearchServer
    Implements IDisposable

    'System.Diagnostics.Process（プログラム側にも同名の代替があるので、System.dll のものを名前で取る）
    Private ReadOnly server As Object

    ''' <summary>
    ''' xUnit builds one NdlSearchServer for the NdlSearchTests class through IClassFixture, so this
    ''' constructor runs once before those tests and Dispose once after them.
    ''' </summary>
    Public Sub New()
        ' The port comes from the NdlSearchUrl setting, so the URL the tests use and the server's
        ' port agree.
        Dim port As Integer = New Uri(ConfigurationManager.AppSettings("NdlSearchUrl")).Port
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NdlSearch.exe")
        ' The exe path is quoted to survive spaces and the port is its only argument;
        ' UseShellExecute must be False for standard output to be redirected.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        ' Process is looked up in the assembly that defines ProcessStartInfo and Start is invoked
        ' by reflection, so server is typed Object and every later call on it is late-bound.
        Dim tpProcess As Type = GetType(ProcessStartInfo).Assembly.GetType("System.Diagnostics.Process")
        server = tpProcess.GetMethod("Start", {GetType(ProcessStartInfo)}).Invoke(Nothing, {psi})
        '待受開始の一行を待つ（起動できなければ出力なしで終わる）
        If server.StandardOutput.ReadLine() Is Nothing Then
            ' ReadLine returned Nothing: the output ended without the listening line, so the
            ' fixture fails before any test runs.
            Throw New InvalidOperationException("NDLサーチ代替サーバーを 127.0.0.1:" & port & " で起動できません")
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill then WaitForExit, so the process has ended before Dispose releases its handle.
        server.Kill()
        server.WaitForExit()
        server.Dispose()
    End Sub

End Class
