''' <summary>
''' 受入画面：書誌検索を開く、選んだ書誌を受け取る、学習件名の拡大編集
''' </summary>
Public Class IntakeTests

    ''' <summary>
    ''' The title criterion passes to the dialog, which searches on opening in prefix mode; copy
    ''' then fills the intake form from the chosen record.
    ''' </summary>
    <Fact>
    Public Sub Search_RunsOnOpenWithTheCriteriaAndCopyFillsTheIntake()
        Dim ukeire = ShowIntake()
        Try
            ukeire.TextBox7.Text = "ねこ"
            WithDialog(Of frm_122_Syosi)(Sub() ukeire.btn_Syosi.PerformClick(),
                Sub(dlg)
                    '条件が渡され、開いたときに検索済み（前方一致）
                    Assert.Equal("ねこ", dlg.txt_BookName.Text)
                    Assert.True(dlg.RadioButton1.Checked)
                    Assert.Equal("資料名1", dlg.Label1.Text)
                    Assert.Equal("ねこのたび|ねこのなつやすみ", Titles(dlg))
                    Assert.Equal("検索結果　-　[ 1 / 2 ]", dlg.Grid_Date.CaptionText)
                    Assert.True(dlg.btn_copy.Enabled)

                    '2行目をクリックして選ぶ
                    dlg.Grid_Date.CurrentCell = New DataGridCell(RowOf(dlg, "ねこのなつやすみ"), 1)
                    ' Selecting the second row moves the caption's current-row count from 1 to 2.
                    Assert.Equal("検索結果　-　[ 2 / 2 ]", dlg.Grid_Date.CaptionText)
                    dlg.btn_copy.PerformClick()
                    ' Copy hides the dialog, and the fields below come from the selected record,
                    ' not the first row.
                    Assert.False(dlg.Visible)
                End Sub)

            Assert.Equal("9784900101029", ukeire.txt_ISBN.Text)
            Assert.Equal("ねこのなつやすみ", ukeire.txt_BookName.Text)
            Assert.Equal("ネコノナツヤスミ", ukeire.txt_BookName_Y.Text)
            Assert.Equal("山田花子", ukeire.txt_Author.Text)
            Assert.Equal("ヤマダハナコ", ukeire.txt_Author_Y.Text)
            Assert.Equal("ひまわり書房", ukeire.cmb_Publish.Text)
            Assert.Equal("2021", ukeire.txt_Year.Text)
            Assert.Equal("1400", ukeire.txt_Cost.Text)
            ' 1540 is 1400 × (1 + 10/100), so this expectation relies on mdlComm.S_Zei holding 10
            ' when the test runs.
            Assert.Equal("1540", ukeire.txt_Price.Text)
            Assert.Equal("ひまわりえほん", ukeire.txt_Series.Text)
            Assert.Equal("ヒマワリエホン", ukeire.txt_Series_Y.Text)
            Assert.Equal("32p", ukeire.txt_Page.Text)
            Assert.Equal("絵本", ukeire.cob_Baitai.Text)
            Assert.Equal("ねこ", ukeire.txt_Matter.Text)
            Assert.Equal("22cm", ukeire.txt_Size.Text)
            Assert.Equal("ネ", ukeire.txt_Tosyo.Text)
            Assert.Equal("ねこ", ukeire.TextBox7.Text)
            Assert.Equal(1, ukeire.chkMarc)
        Finally
            ukeire.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Cancel copies no record but writes the edited criteria back to the intake form, and the next
    ''' opening searches with them.
    ''' </summary>
    <Fact>
    Public Sub Cancel_WritesTheCriteriaBackAndTheyComeBackOnTheNextSearch()
        Dim ukeire = ShowIntake()
        Try
            ukeire.TextBox9.Text = "佐藤"
            WithDialog(Of frm_122_Syosi)(Sub() ukeire.btn_Syosi.PerformClick(),
                Sub(dlg)
                    Assert.Equal("うちゅうのふしぎ|ほしのずかん", Titles(dlg))
                    dlg.txt_Author.Text = ""
                    dlg.txt_BookName.Text = "ほし"
                    dlg.RadioButton2.Checked = True
                    dlg.txt_Publish.Text = "あおぞら出版"
                    dlg.btn_cancel.PerformClick()
                    Assert.False(dlg.Visible)
                End Sub)

            Assert.Equal("ほし", ukeire.TextBox7.Text)
            ' The match mode returns as Label11, with 1 for RadioButton2; the cleared author
            ' empties TextBox9 and the publisher lands in cmb_Publish.
            Assert.Equal("1", ukeire.Label11.Text)
            Assert.Equal("", ukeire.TextBox9.Text)
            Assert.Equal("あおぞら出版", ukeire.cmb_Publish.Text)
            Assert.Equal("", ukeire.txt_BookName.Text)

            '戻った条件（部分一致）でもう一度開く
            WithDialog(Of frm_122_Syosi)(Sub() ukeire.btn_Syosi.PerformClick(),
                Sub(dlg)
                    ' Label11 restores RadioButton2 on reopening, and the search with ほし and the
                    ' publisher leaves one title.
                    Assert.True(dlg.RadioButton2.Checked)
                    Assert.Equal("ほしのずかん", Titles(dlg))
                End Sub)
        Finally
            ukeire.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each topic is stored as name, kana and pages, each field followed by ``; the zoom editor
    ''' shows one row per topic and writes back only through 閉じる.
    ''' </summary>
    <Fact>
    Public Sub LearningTopics_ZoomEditorRoundTrips()
        Dim ukeire = ShowIntake()
        Try
            '2つ目はカナが空（閉じるで書いたときの「 ``」）
            Dim two As String = "算数``サンスウ``12ﾍﾟｰｼﾞ``理科`` ``3ﾍﾟｰｼﾞ``"
            ukeire.txt_GaksyMatter.Text = two
            WithDialog(Of Form7)(Sub() ukeire.btn_GaksyMatter.PerformClick(),
                Sub(zoom)
                    Dim g = zoom.DataGridView1
                    Assert.Equal("txt_GaksyMatter", zoom.Txt_CtlName.Text)
                    ' Two topics give three rows because the grid counts its trailing new row,
                    ' which Rows(2) fills below.
                    Assert.Equal(3, g.Rows.Count)
                    Assert.Equal("理科", g.Rows(1).Cells(0).Value)
                    ' The stored single-space kana shows as an empty cell, yet three is built from
                    ' two unchanged, so it is written back as a space.
                    Assert.Equal("", g.Rows(1).Cells(1).Value)
                    Assert.Equal("3ﾍﾟｰｼﾞ", g.Rows(1).Cells(2).Value)

                    '新しい行に3つ目を入れて閉じる
                    Dim values() As String = {"国語", "コクゴ", "5ﾍﾟｰｼﾞ"}
                    For c As Integer = 0 To 2
                        ' Moving CurrentCell commits the previous cell's edit, so each value is
                        ' stored before the next cell opens; the last one is still being edited
                        ' when 閉じる is pressed and is kept.
                        g.CurrentCell = g.Rows(2).Cells(c)
                        g.BeginEdit(True)
                        g.EditingControl.Text = values(c)
                    Next
                    zoom.Btn_閉じる.PerformClick()
                End Sub)
            Dim three As String = two & "国語``コクゴ``5ﾍﾟｰｼﾞ``"
            Assert.Equal(three, ukeire.txt_GaksyMatter.Text)

            '閉じる以外で閉じたときは書き戻さない
            WithDialog(Of Form7)(Sub() ukeire.btn_GaksyMatter.PerformClick(),
                Sub(zoom)
                    Assert.Equal(4, zoom.DataGridView1.Rows.Count)
                    zoom.DataGridView1.Rows(0).Cells(0).Value = "音楽"
                    ' Closing with Close instead of 閉じる discards the 音楽 edit, leaving the intake
                    ' text equal to three.
                    zoom.Close()
                End Sub)
            Assert.Equal(three, ukeire.txt_GaksyMatter.Text)
        Finally
            ukeire.Dispose()
        End Try
    End Sub

    '別置記号・分類記号の E/P から媒体種別、それ以外の分類記号は分類へ
    <Theory>
    <InlineData("ねこのたび", "絵本", "726")>
    <InlineData("ねこのなつやすみ", "絵本", "")>
    <InlineData("ももたろう", "紙芝居", "913")>
    <InlineData("うちゅうのふしぎ", "", "440")>
    Public Sub Copy_MapsEAndPToTheMediaType(title As String, baitai As String, bunrui As String)
        ' Among these records, うちゅうのふしぎ gets no media type but a classification, and ねこのなつやすみ gets
        ' 絵本 with an empty classification.
        Dim ukeire = CopyFromSearch(title, Nothing)
        Assert.Equal(baitai, ukeire.cob_Baitai.Text)
        Assert.Equal(bunrui, ukeire.txt_Bunrui.Text)
        ukeire.Dispose()
    End Sub

    '図書記号の無い書誌は、図書記号項目に従って資料名か著者名の読みの先頭1文字か2文字（読みが1文字ならその1文字）
    <Theory>
    <InlineData("資料名1", "ネ", "")>
    <InlineData("資料名2", "ネコ", "")>
    <InlineData("著者名1", "ヤ", "")>
    <InlineData("著者名2", "ヤマ", "")>
    <InlineData("", "", "")>
    <InlineData("資料名2", "ネ", "ネ")>
    <InlineData("著者名2", "ヤ", "ヤ")>
    Public Sub Copy_DerivesTheBookMarkFromTheReading(rule As String, tosyo As String, reading As String)
        ' Label1 sets the book-mark rule, and readings patched into tblDate replace the record's
        ' own before copy reads them.
        Dim ukeire = CopyFromSearch("ねこのたび",
            Sub(dlg)
                dlg.Label1.Text = rule
                ' With no override the record's readings give ネ or ネコ for title rules and ヤ or ヤマ
                ' for author rules; a one-character reading caps a two-character rule at that
                ' character.
                If reading <> "" Then
                    Dim r As DataRow = dlg.tblDate.Rows(RowOf(dlg, "ねこのたび"))
                    r("書名ふりがな") = reading
                    r("著者名ふりがな") = reading
                End If
            End Sub)
        Assert.Equal(tosyo, ukeire.txt_Tosyo.Text)
        ukeire.Dispose()
    End Sub

    '税込価格は本体価格（数字だけにしたもの）×（1＋税率/100）の切り捨て、税率が無ければ空
    <Theory>
    <InlineData("10", "1430")>
    <InlineData("", "")>
    Public Sub Copy_ComputesThePriceWithTax(zei As String, price As String)
        Dim saved As String = mdlComm.S_Zei
        Try
            mdlComm.S_Zei = zei
            ' Cost keeps only the digits of 1,300円, which is 1300; at rate 10, 1300 × 1.1 = 1430,
            ' and an empty rate leaves the price empty.
            Dim ukeire = CopyFromSearch("ねこのたび", Sub(dlg) dlg.tblDate.Rows(RowOf(dlg, "ねこのたび"))("価格") = "1,300円")
            Assert.Equal("1300", ukeire.txt_Cost.Text)
            Assert.Equal(price, ukeire.txt_Price.Text)
            ukeire.Dispose()
        Finally
            mdlComm.S_Zei = saved
        End Try
    End Sub

    '書誌検索のウェイト表（Weight1 = 1, 2, 3）ごとのチェックデジット
    <Theory>
    <InlineData(1, 11, 0, 4)>
    <InlineData(2, 10, 0, 6)>
    <InlineData(3, 10, 1, 3)>
    Public Sub CheckDigit_ForEachWeightTable(table As Integer, modulus As Integer, flg As Integer, digit As Integer)
        Dim weights()() As Long = {New Long() {7, 6, 5, 4, 3, 2, 7, 6, 5, 4, 3, 2},
                                   New Long() {1, 2, 1, 2, 1, 2, 1, 2, 1, 2, 1, 2},
                                   New Long() {1, 3, 1, 3, 1, 3, 1, 3, 1, 3, 1, 3}}
        '本体は右詰め：1234567 は末尾7つのウェイトに掛かる（表1：2,7,6,5,4,3,2 → 106、106 Mod 11 = 7、11 - 7 = 4）
        Dim body As Long = If(table = 3, 1234568, 1234567)
        ' By the same right-aligned weighting, table 2 gives 1·2+2·1+3·2+4·1+5·2+6·1+7·2 = 44, 44
        ' Mod 10 = 4, 10 − 4 = 6; table 3 on 1234568 gives 63, and with flg 1 the expected digit
        ' is the remainder 3 itself.
        Assert.Equal(digit, getCheckDigit(body, weights(table - 1), modulus, flg))
    End Sub

    <Fact>
    Public Sub IsNull_CountsEmptyTextAsNull()
        ' Nothing, DBNull.Value and "" all count as null, while "0" does not.
        Assert.True(IsNull(Nothing))
        Assert.True(IsNull(DBNull.Value))
        Assert.True(IsNull(""))
        Assert.False(IsNull("0"))
    End Sub

    '書名で書誌検索を開き（自動検索）、その書名の行をコピーした受入画面を返す
    Private Function CopyFromSearch(title As String, before As Action(Of frm_122_Syosi)) As frm_12_Ukeire
        Dim ukeire = ShowIntake()
        ukeire.TextBox7.Text = title
        WithDialog(Of frm_122_Syosi)(Sub() ukeire.btn_Syosi.PerformClick(),
            Sub(dlg)
                ' before runs while the dialog is open, ahead of row selection, so tests can
                ' change the rule or row data first.
                If before IsNot Nothing Then before(dlg)
                dlg.Grid_Date.CurrentCell = New DataGridCell(RowOf(dlg, title), 1)
                dlg.btn_copy.PerformClick()
            End Sub)
        Return ukeire
    End Function

End Class
