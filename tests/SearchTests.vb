''' <summary>
''' 書誌データ検索（受入画面から開く）：児童書誌データ・TRC・DORNENIA の検索と入力チェック
''' </summary>
Public Class SearchTests

    '受入画面から書誌検索を開き、表示中に act を実行する
    Private Sub WithSearch(act As Action(Of frm_122_Syosi))
        ' The intake form has to be shown first because the search dialog is opened from its
        ' button. It is disposed in Finally even when an assertion inside fails.
        Dim ukeire = ShowIntake()
        Try
            ' WithDialog starts its polling timer before the click, so act runs inside the modal
            ' dialog's own message loop once the dialog is visible.
            WithDialog(Of frm_122_Syosi)(Sub() ukeire.btn_Syosi.PerformClick(), act)
        Finally
            ukeire.Dispose()
        End Try
    End Sub

    '検索欄に値を入れる
    Private Sub SetField(dlg As frm_122_Syosi, field As String, value As String)
        ' A name that matches no Case, including the empty string used when there is no second
        ' criterion, leaves every box untouched.
        Select Case field
            Case "ISBN" : dlg.txt_No.Text = value
            Case "書名" : dlg.txt_BookName.Text = value
            Case "書名よみ" : dlg.txt_YomiBook.Text = value
            Case "叢書名" : dlg.txt_Series.Text = value
            Case "著者名" : dlg.txt_Author.Text = value
            Case "著者名よみ" : dlg.txt_YomiAuthor.Text = value
            Case "出版社" : dlg.txt_Publish.Text = value
        End Select
    End Sub

    '検索開始を押し、結果の書名を返す。見出しとコピーボタンも確かめる
    Private Function Search(dlg As frm_122_Syosi) As String
        dlg.Btn_Kensaku.PerformClick()
        ' The row count decides both checks. Zero expects the "no data" caption and a disabled
        ' copy button. Otherwise the caption shows position 1 of n with full-width spaces, so
        ' three rows give "[ 1 / 3 ]".
        Dim n As Integer = dlg.tblDate.Rows.Count
        If n = 0 Then
            Assert.Equal("検索結果 - 該当データなし", dlg.Grid_Date.CaptionText)
            Assert.False(dlg.btn_copy.Enabled)
        Else
            Assert.Equal("検索結果　-　[ 1 / " & n & " ]", dlg.Grid_Date.CaptionText)
            Assert.True(dlg.btn_copy.Enabled)
        End If
        ' Titles sorts ordinally, so each expected string in the InlineData lists titles in that
        ' order, and an empty string means no rows.
        Return Titles(dlg)
    End Function

    '児童書誌データ：ISBN（13・10・9桁、ハイフン付き）、前方一致・部分一致、出版社は完全一致、2項目は AND
    <Theory>
    <InlineData("ISBN", "9784900101012", "", "", False, "ねこのたび")>
    <InlineData("ISBN", "4900202029", "", "", False, "ほしのずかん")>
    <InlineData("ISBN", "490030301", "", "", False, "はじめてのりょうり")>
    <InlineData("ISBN", "978-4-900202-01-6", "", "", False, "うちゅうのふしぎ")>
    <InlineData("書名", "ねこ", "", "", False, "ねこのたび|ねこのなつやすみ")>
    <InlineData("書名", "ねこ", "", "", True, "ねこのたび|ねこのなつやすみ|まよなかのねこ")>
    <InlineData("書名よみ", "ネコ", "", "", False, "ねこのたび|ねこのなつやすみ")>
    <InlineData("叢書名", "かがく", "", "", False, "うちゅうのふしぎ|ほしのずかん")>
    <InlineData("著者名", "鈴木", "", "", False, "はじめてのりょうり|まよなかのねこ")>
    <InlineData("著者名よみ", "ハナコ", "", "", True, "ねこのたび|ねこのなつやすみ")>
    <InlineData("出版社", "もりのこ社", "", "", False, "ことばあそびうた|はじめてのりょうり")>
    <InlineData("出版社", "もりのこ", "", "", False, "")>
    <InlineData("著者名", "鈴木", "書名", "ねこ", True, "まよなかのねこ")>
    Public Sub BookData_SearchesByEachField(field1 As String, value1 As String, field2 As String, value2 As String, isPartial As Boolean, expected As String)
        WithSearch(Sub(dlg)
                       ' The dialog opens with the children's bibliographic data source already
                       ' selected; other sources are chosen by clicking their radio buttons.
                       Assert.True(dlg.rad_Syosi.Checked)
                       SetField(dlg, field1, value1)
                       SetField(dlg, field2, value2)
                       If isPartial Then
                           ' These five radio buttons switch the text criteria to partial match.
                           ' With them, "ねこ" also finds "まよなかのねこ", giving three titles instead of
                           ' the two that start with "ねこ".
                           For Each rb In {dlg.RadioButton2, dlg.RadioButton4, dlg.RadioButton6, dlg.RadioButton8, dlg.RadioButton10}
                               rb.Checked = True
                           Next
                       End If
                       Assert.Equal(expected, Search(dlg))
                   End Sub)
    End Sub

    'TRC（SJIS・UTF8 とも TrcDB.mdb）：選ぶと全件が一覧され、ISBN・書名・著者名で探せる
    <Theory>
    <InlineData("TRC")>
    <InlineData("TRCUTF8")>
    Public Sub Trc_ListsTheTableAndSearchesIt(source As String)
        WithSearch(Sub(dlg)
                       ' Selecting a source lists its whole table before any criterion is entered,
                       ' which is why the copy button is already enabled.
                       If source = "TRC" Then dlg.rad_TRC.PerformClick() Else dlg.rad_TRCUTF8.PerformClick()
                       Assert.Equal("うさぎのパンやさん|うちゅうのふしぎ|はじめてのりょうり|むかしのまちのくらし", Titles(dlg))
                       Assert.True(dlg.btn_copy.Enabled)

                       dlg.txt_No.Text = "9784909999122"
                       Assert.Equal("うちゅうのふしぎ", Search(dlg))
                       ' Each box is cleared before the next one is filled, so every search here
                       ' uses a single criterion.
                       dlg.txt_No.Text = ""
                       dlg.txt_BookName.Text = "はじめて"
                       Assert.Equal("はじめてのりょうり", Search(dlg))
                       dlg.txt_BookName.Text = ""
                       dlg.txt_Author.Text = "森田"
                       Assert.Equal("うさぎのパンやさん|はじめてのりょうり", Search(dlg))
                   End Sub)
    End Sub

    'DORNENIA（BookDataConnection の Bookdata）：ISBN・書名・著者名、該当なしはコピー不可
    <Fact>
    Public Sub Dornenia_SearchesTheBookDatabase()
        WithSearch(Sub(dlg)
                       dlg.rad_NAC.PerformClick()
                       dlg.txt_No.Text = "9784881230121"
                       Assert.Equal("もりのおんがくかい", Search(dlg))
                       dlg.txt_No.Text = ""
                       dlg.txt_Author.Text = "佐藤"
                       Assert.Equal("うみのいきもの|きょうりゅうのひみつ", Search(dlg))
                       dlg.txt_Author.Text = ""
                       dlg.txt_BookName.Text = "ひみつ"
                       ' RadioButton2 switches the title to partial match, which is needed because
                       ' "ひみつ" is not at the start of "きょうりゅうのひみつ".
                       dlg.RadioButton2.Checked = True
                       Assert.Equal("きょうりゅうのひみつ", Search(dlg))
                       ' The title keeps partial match; a title that matches nothing goes through
                       ' Search's zero-row branch, so the copy button must be disabled.
                       dlg.txt_BookName.Text = "ありません"
                       Assert.Equal("", Search(dlg))
                   End Sub)
    End Sub

    '条件なし、1～8桁のISBNはメッセージを出して検索しない（ISBNは消す）
    <Fact>
    Public Sub Search_RejectsNoCriterionAndAShortIsbn()
        WithSearch(Sub(dlg)
                       Using answerer As New MessageBoxAnswerer()
                           ' The first click has no criterion at all and must only show a message.
                           dlg.Btn_Kensaku.PerformClick()
                           ' Eight digits is shorter than the nine, ten and thirteen digits
                           ' accepted in the other test, so the second click is also rejected and
                           ' the box is cleared.
                           dlg.txt_No.Text = "49001010"
                           dlg.Btn_Kensaku.PerformClick()
                           ' The answerer records each box in the order shown and closes it with
                           ' OK, so the array order follows the two clicks.
                           Assert.Equal({"検索条件を指定してから検索してください。", "入力されたISBNが正しくありません"}, answerer.Texts.ToArray())
                       End Using
                       Assert.Equal("", dlg.txt_No.Text)
                       ' Neither click ran a search, so the result table stays empty.
                       Assert.Equal(0, dlg.tblDate.Rows.Count)
                   End Sub)
    End Sub

End Class
