' Runs a book-data search form. On load it builds the result table and the grid style, copies
' txt_Code from the shared frm_12_Ukeire_Instance and applies the selected source through
' rad_click. If any criteria box already holds text, it searches at once. Btn_Kensaku_Click checks
' the criteria and hands the search to the NAC, JPN or default routine, and each of these fills
' tblDate, the grid's data source. Grid_Date_CurrentCellChanged keeps the caption showing the
' current row against the row count. btn_cancel_Click writes the criteria, match flags and source
' choice back to the shared frm_12_Ukeire_Instance and closes the form.
Imports System.Data.Odbc


Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters here: the weight tables and connections are set first, then the table and grid
    ''' style are built, then rad_click runs, and only after that the automatic search, so the
    ''' search result is not wiped.
    ''' </summary>
    Private Sub frm_122_Syosi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '2020日本語国立　追加

        ColWeight(0) = 7
        ' Indices 0–11 run 7 down to 2 and then repeat 7 down to 2, twelve entries in all.
        ColWeight(1) = 6
        ColWeight(2) = 5
        ColWeight(3) = 4
        ColWeight(4) = 3
        ColWeight(5) = 2
        ColWeight(6) = 7
        ColWeight(7) = 6
        ColWeight(8) = 5
        ColWeight(9) = 4
        ColWeight(10) = 3
        ColWeight(11) = 2

        ' Twelve entries alternating 1, 2, starting with 1 at index 0.
        ColWeight2(0) = 1
        ColWeight2(1) = 2
        ColWeight2(2) = 1
        ColWeight2(3) = 2
        ColWeight2(4) = 1
        ColWeight2(5) = 2
        ColWeight2(6) = 1
        ColWeight2(7) = 2
        ColWeight2(8) = 1
        ColWeight2(9) = 2
        ColWeight2(10) = 1
        ColWeight2(11) = 2

        ' Twelve entries alternating 1, 3, starting with 1 at index 0.
        ColWeight3(0) = 1
        ColWeight3(1) = 3
        ColWeight3(2) = 1
        ColWeight3(3) = 3
        ColWeight3(4) = 1
        ColWeight3(5) = 3
        ColWeight3(6) = 1
        ColWeight3(7) = 3
        ColWeight3(8) = 1
        ColWeight3(9) = 3
        ColWeight3(10) = 1
        ColWeight3(11) = 3

        ' This new instance is stored in Me.frm_12_Ukeire, but the txt_Code copy below and every
        ' write in btn_cancel_Click go to prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance
        ' instead.
        Me.frm_12_Ukeire = New frm_12_Ukeire()

        SvrConnection1 = MC.Str.GetServerConnection()                                   '１１２＿異動＿snewの追加

        ' Jet OLEDB connection string for BookData.mdb in the Bookdata folder under the
        ' application's startup directory, so the file must sit beside the executable.
        Conect = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\BookData.mdb"

        ' Lets the form's KeyPress handler see keys before the focused control does, which the
        ' Enter-to-next-control behaviour depends on.
        KeyPreview = True

        '/*** 書影取込の新規追加　2006/05/18 ***************************
        CreateTable()
        ' CreateTable must run first, because CreateStyle ends by binding Grid_Date to tblDate and
        ' the style's MappingName values must match the columns CreateTable adds.
        CreateStyle()
        btn_copy.Enabled = False
        but_CD.Enabled = False
        ' Bn becomes 1 when any of the seven criteria boxes already has text, for example an ISBN
        ' typed in before the form opened, and that triggers the search below.
        Dim Bn As Integer = 0
        If txt_No.TextLength <> 0 Then Bn = 1
        If txt_BookName.TextLength <> 0 Then Bn = 1
        If txt_YomiBook.TextLength <> 0 Then Bn = 1
        If txt_Series.TextLength <> 0 Then Bn = 1
        If txt_Author.TextLength <> 0 Then Bn = 1
        If txt_YomiAuthor.TextLength <> 0 Then Bn = 1
        If txt_Publish.Text <> "" Then Bn = 1

        '*************************************************************************/

        txt_Code.Text = prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Text '2020日本語国立　追加

        ' CreateTable has just cleared every row, so at load this first branch is the one taken
        ' and the caption shows no count.
        If tblDate.Rows.Count = 0 Then
            Grid_Date.CaptionText = "検索結果　-"
        Else
            ' RowNumber is zero-based, hence the +1. With "#,###" the current row 0 of 1234 rows
            ' shows as "[ 1 / 1,234 ]".
            Grid_Date.CaptionText = "検索結果　-　[ " & Format(Grid_Date.CurrentCell.RowNumber + 1, "#,###") _
                        & " / " & Format(tblDate.Rows.Count, "#,###") & " ]"
            Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
        End If

        ' Each checked source calls the same rad_click. If none of rad_Syosi, rad_TRC, rad_TRCUTF8
        ' or rad_NAC is checked (for example only rad_JPN), rad_click is not called.
        If rad_Syosi.Checked = True Then    '2020日本語版追加
            rad_click()
        ElseIf rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            rad_click()
        ElseIf rad_NAC.Checked = True Then
            rad_click()
        End If

        ' 自動検索は rad_click の後（rad_click は一覧を消すため）
        If Bn = 1 Then
            ' The form's own sender and EventArgs are passed on, so the search runs exactly as if
            ' the button had been pressed, including its criteria checks.
            Btn_Kensaku_Click(sender, e)
        End If

    End Sub

    ''' <summary>
    ''' Turns Enter into a move to the next tab stop: forward, tab-stop controls only, nested
    ''' controls included, wrapping at the end. Handled = True stops the key from reaching the
    ''' control.
    ''' </summary>
    Private Sub frm_122_Syosi_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        If e.KeyChar = Chr(Keys.Return) Then
            SelectNextControl(ActiveControl, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Closes the form after pushing every criteria box, every match-mode pair and the source
    ''' choice back onto the shared frm_12_Ukeire_Instance.
    ''' </summary>
    Private Sub btn_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cancel.Click


        ' An empty box writes "" to the target, so a criterion left blank here also clears the
        ' matching field on the receiving form.
        If txt_No.TextLength <> 0 Then
            '文字をセットしてから閉じる
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.txt_No.Text = txt_No.Text
        Else
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.txt_No.Text = ""
        End If

        ' Each radio pair maps to a label as 0 for the odd button and 1 for the even one. If
        ' neither button of a pair is checked, that label keeps its old text.
        If RadioButton1.Checked = True Then     '２０１９日本語対応（追加）
            ' With late binding the integer 0 becomes the label text "0", and 1 becomes "1".
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label11.Text = 0
        ElseIf RadioButton2.Checked = True Then
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label11.Text = 1
        End If


        ' The book name goes to TextBox7. The series and author below go to TextBox8 and TextBox9,
        ' while the readings and publisher go to fields with matching names.
        If txt_BookName.TextLength <> 0 Then
            '文字をセットしてから閉じる
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox7.Text = txt_BookName.Text
        Else
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox7.Text = ""
        End If

        If RadioButton3.Checked = True Then     '２０１９日本語対応（追加）
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label12.Text = 0
        ElseIf RadioButton4.Checked = True Then
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label12.Text = 1
        End If

        If txt_YomiBook.TextLength <> 0 Then
            '文字をセットしてから閉じる
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.txt_YomiBook.Text = txt_YomiBook.Text
        Else
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.txt_YomiBook.Text = ""
        End If

        If RadioButton5.Checked = True Then     '２０１９日本語対応（追加）
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label13.Text = 0
        ElseIf RadioButton6.Checked = True Then
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label13.Text = 1
        End If

        If txt_Series.TextLength <> 0 Then
            '文字をセットしてから閉じる
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox8.Text = txt_Series.Text
        Else
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox8.Text = ""
        End If

        If RadioButton7.Checked = True Then     '２０１９日本語対応（追加）
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label14.Text = 0
        ElseIf RadioButton8.Checked = True Then
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label14.Text = 1
        End If

        If txt_Author.TextLength <> 0 Then
            '文字をセットしてから閉じる
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox9.Text = txt_Author.Text
        Else
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox9.Text = ""
        End If

        If RadioButton9.Checked = True Then     '２０１９日本語対応（追加）
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label15.Text = 0
        ElseIf RadioButton10.Checked = True Then
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.Label15.Text = 1
        End If

        If txt_YomiAuthor.TextLength <> 0 Then
            '文字をセットしてから閉じる
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.txt_YomiAuthor.Text = txt_YomiAuthor.Text
        Else
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.txt_YomiAuthor.Text = ""
        End If

        ' The publisher is compared with "" rather than by TextLength, but both tests treat an
        ' empty box the same way.
        If txt_Publish.Text <> "" Then
            '文字をセットしてから閉じる
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.cmb_Publish.Text = txt_Publish.Text
        Else
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.cmb_Publish.Text = ""
        End If

        ' TRC and TRC UTF-8 both give chkMarc 2 and rad_Syosi gives 1. With rad_NAC or rad_JPN
        ' checked, chkMarc keeps its previous value.
        If rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.chkMarc = 2
        ElseIf rad_Syosi.Checked = True Then
            prjSchoolPRO7.frm_12_Ukeire.frm_12_Ukeire_Instance.chkMarc = 1
        End If

        Me.Close()

    End Sub

    '/*** 書影取込の新規追加　2006/05/18 ****************************************************
    '    '図書書影検索結果グリッドの表示テーブル定義
    Private Sub CreateTable()

        ' Clearing the rows and then the columns lets this run again and rebuild the schema from
        ' nothing. The grid columns defined in CreateStyle bind to these column names.
        tblDate.Clear()
        tblDate.Columns.Clear()

        ' 27 columns, all String except 出版年 (Integer) and 登録番号 (Double). Only 13 of them get a
        ' grid column style in CreateStyle, the rest have none.
        tblDate.Columns.Add(New DataColumn("ISBN", GetType(String)))
        tblDate.Columns.Add(New DataColumn("書名", GetType(String)))
        tblDate.Columns.Add(New DataColumn("書名ふりがな", GetType(String)))
        tblDate.Columns.Add(New DataColumn("著者名", GetType(String)))
        tblDate.Columns.Add(New DataColumn("著者名ふりがな", GetType(String)))
        tblDate.Columns.Add(New DataColumn("出版社", GetType(String)))
        ' Because 出版年 is typed Integer, the search routines must store a whole number or DBNull
        ' there, and the grid then shows DBNull as "" through NullText.
        tblDate.Columns.Add(New DataColumn("出版年", GetType(Integer)))
        tblDate.Columns.Add(New DataColumn("価格", GetType(String)))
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
        tblDate.Columns.Add(New DataColumn("注記", GetType(String)))
        tblDate.Columns.Add(New DataColumn("備考", GetType(String)))
        tblDate.Columns.Add(New DataColumn("副書名", GetType(String)))
        tblDate.Columns.Add(New DataColumn("副書名かな", GetType(String)))
        tblDate.Columns.Add(New DataColumn("学習件名", GetType(String)))
        tblDate.Columns.Add(New DataColumn("利用対象", GetType(String)))

    End Sub

    '図書書影検索結果グリッドの表示書式定義
    Private Sub CreateStyle()

        'グリッドスタイルテーブル作成
        Dim mts1 As DataGridTableStyle = New DataGridTableStyle
        ' The style is added to the grid before its properties are set. The settings below still
        ' take effect because they change the same object the grid holds.
        Grid_Date.TableStyles.Add(mts1)

        '行の高さを指定
        mts1.PreferredRowHeight = 26
        mts1.RowHeadersVisible = True
        ' This second assignment replaces the 26 set two lines up, so 5 is the preferred row
        ' height that stays.
        mts1.PreferredRowHeight = 5
        ' Grid_Date.ReadOnly is set to True at the end of this method, so cells cannot be edited
        ' even though the style allows it.
        mts1.ReadOnly = False

        ' The columns appear in the order they are added: ISBN, 資料名, 資料名カナ, 著者名, 著者名カナ, 出版社, 出版年,
        ' 価格, 叢書名等, 頁数, 分類記号, 学習件名, 利用対象. The variable numbers do not follow this order.
        Dim txt1 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt1.HeaderText = "ISBN"
        'マッピングテーブル列名指定
        txt1.MappingName = "ISBN"
        '幅を指定
        txt1.Width = 200
        'NULL文字列の表示
        txt1.NullText = ""
        'セル内の要素のアラインメントを指定
        txt1.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt1.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt1.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt1.TextBox.ImeMode = ImeMode.Disable
        'セル内のフォントを指定
        txt1.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt1)

        ' The header reads 資料名 but the column is bound to the table column 書名. The header text and
        ' MappingName differ in the same way for the reading column.
        Dim txt2 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt2.HeaderText = "資料名"
        'マッピングテーブル列名指定
        txt2.MappingName = "書名"
        '幅を指定
        txt2.Width = 300
        'NULL文字列の表示
        txt2.NullText = ""
        'セル内の要素のアラインメントを指定
        txt2.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt2.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt2.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt2.TextBox.ImeMode = ImeMode.Hiragana
        'セル内のフォントを指定
        txt2.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt2)

        ' Reading columns use ImeMode.KatakanaHalf, name columns use Hiragana, and numeric or code
        ' columns use Disable.
        Dim txt3 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt3.HeaderText = "資料名カナ"
        'マッピングテーブル列名指定
        txt3.MappingName = "書名ふりがな"
        '幅を指定
        txt3.Width = 300
        'NULL文字列の表示
        txt3.NullText = ""
        'セル内の要素のアラインメントを指定
        txt3.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt3.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt3.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt3.TextBox.ImeMode = ImeMode.KatakanaHalf
        'セル内のフォントを指定
        txt3.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt3)

        Dim txt4 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt4.HeaderText = "著者名"
        'マッピングテーブル列名指定
        txt4.MappingName = "著者名"
        '幅を指定
        txt4.Width = 300
        'NULL文字列の表示
        txt4.NullText = ""
        'セル内の要素のアラインメントを指定
        txt4.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt4.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt4.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt4.TextBox.ImeMode = ImeMode.Hiragana
        'セル内のフォントを指定
        txt4.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt4)

        ' txt9 is added fifth, so the author reading sits next to the author name whatever the
        ' variable's number suggests.
        Dim txt9 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt9.HeaderText = "著者名カナ"
        'マッピングテーブル列名指定
        txt9.MappingName = "著者名ふりがな"
        '幅を指定
        txt9.Width = 300
        'NULL文字列の表示
        txt9.NullText = ""
        'セル内の要素のアラインメントを指定
        txt9.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt9.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt9.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt9.TextBox.ImeMode = ImeMode.KatakanaHalf
        'セル内のフォントを指定
        txt9.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt9)

        Dim txt5 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt5.HeaderText = "出版社"
        'マッピングテーブル列名指定
        txt5.MappingName = "出版社"
        '幅を指定
        txt5.Width = 170
        'NULL文字列の表示
        txt5.NullText = ""
        'セル内の要素のアラインメントを指定
        txt5.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt5.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt5.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt5.TextBox.ImeMode = ImeMode.KatakanaHalf
        'セル内のフォントを指定
        txt5.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt5)

        ' Year, price and page count are right-aligned in their cells, while text columns are
        ' left-aligned.
        Dim txt6 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt6.HeaderText = "出版年"
        'マッピングテーブル列名指定
        txt6.MappingName = "出版年"
        '幅を指定
        txt6.Width = 90
        'NULL文字列の表示
        txt6.NullText = ""
        'セル内の要素のアラインメントを指定
        txt6.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt6.TextAlign = HorizontalAlignment.Right
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt6.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt6.TextBox.ImeMode = ImeMode.Disable
        'セル内のフォントを指定
        txt6.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt6)

        Dim txt7 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt7.HeaderText = "価格"
        'マッピングテーブル列名指定
        txt7.MappingName = "価格"
        '幅を指定
        txt7.Width = 100
        'NULL文字列の表示
        txt7.NullText = ""
        'セル内の要素のアラインメントを指定
        txt7.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt7.TextAlign = HorizontalAlignment.Right
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt7.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt7.TextBox.ImeMode = ImeMode.Disable
        'セル内のフォントを指定
        txt7.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt7)

        ' txt19 places 叢書名等 between 価格 and 頁数. 叢書名等かな exists in tblDate but has no column here.
        Dim txt19 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt19.HeaderText = "叢書名等"
        'マッピングテーブル列名指定
        txt19.MappingName = "叢書名等"
        '幅を指定
        txt19.Width = 300
        'NULL文字列の表示
        txt19.NullText = ""
        'セル内の要素のアラインメントを指定
        txt19.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt19.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt19.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt19.TextBox.ImeMode = ImeMode.Hiragana
        'セル内のフォントを指定
        txt19.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt19)

        Dim txt10 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt10.HeaderText = "頁数"
        'マッピングテーブル列名指定
        txt10.MappingName = "頁数"
        '幅を指定
        txt10.Width = 70
        'NULL文字列の表示
        txt10.NullText = ""
        'セル内の要素のアラインメントを指定
        txt10.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt10.TextAlign = HorizontalAlignment.Right
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt10.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt10.TextBox.ImeMode = ImeMode.Disable
        'セル内のフォントを指定
        txt10.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt10)

        ' After 分類記号, the columns 別置記号, 件名, 内容 and the others in tblDate get no style. Only 学習件名
        ' and 利用対象 follow.
        Dim txt11 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt11.HeaderText = "分類記号"
        'マッピングテーブル列名指定
        txt11.MappingName = "分類記号"
        '幅を指定
        txt11.Width = 100
        'NULL文字列の表示
        txt11.NullText = ""
        'セル内の要素のアラインメントを指定
        txt11.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt11.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt11.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt11.TextBox.ImeMode = ImeMode.Disable
        'セル内のフォントを指定
        txt11.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt11)

        '2020日本語国立　追加

        Dim txt15 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt15.HeaderText = "学習件名"
        'マッピングテーブル列名指定
        txt15.MappingName = "学習件名"
        '幅を指定
        txt15.Width = 3000
        'NULL文字列の表示
        txt15.NullText = ""
        'セル内の要素のアラインメントを指定
        txt15.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt15.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt15.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt15.TextBox.ImeMode = ImeMode.Disable
        'セル内のフォントを指定
        txt15.TextBox.Font = Grid_Date.Font
        '最大文字数を指定
        txt15.TextBox.MaxLength = 32767
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt15)

        ' 利用対象 is the last column style added, so it is the right-most column in the grid.
        Dim txt16 As DataGridTextAlignColumn = New DataGridTextAlignColumn
        '書式を作成
        '書式ヘッダータイトル指定
        txt16.HeaderText = "利用対象"
        'マッピングテーブル列名指定
        txt16.MappingName = "利用対象"
        '幅を指定
        txt16.Width = 200
        'NULL文字列の表示
        txt16.NullText = ""
        'セル内の要素のアラインメントを指定
        txt16.Alignment = HorizontalAlignment.Center
        'セル内のTEXTアラインメントを指定
        txt16.TextAlign = HorizontalAlignment.Left
        'テキストボックスの参照; グリッドコントロールの設定時に使用
        txt16.TextBox.BackColor = Color.Yellow
        'ＩＭＥの定義
        txt16.TextBox.ImeMode = ImeMode.Disable
        'セル内のフォントを指定
        txt16.TextBox.Font = Grid_Date.Font
        '上記の書式をスタイルに追加
        mts1.GridColumnStyles.Add(txt16)

        ' 偶数行の背景色
        mts1.AlternatingBackColor = Color.AliceBlue
        ' グリッド線の色
        mts1.GridLineColor = Color.SlateGray

        '※ 作成したスタイルを設定する際に、グリッド生成後に設定する場合にはGRID.SetDataBindingを行う必要があり
        Grid_Date.DataSource = tblDate
        '↓ DataSourceの後に行う必要あり
        'グリッド線の色
        Grid_Date.GridLineColor = Color.SlateGray
        '行ヘッダ幅を指定
        Grid_Date.TableStyles(0).RowHeaderWidth = 26
        'ソート機能無し
        Grid_Date.TableStyles(0).AllowSorting = False
        'キャプション表示
        Grid_Date.CaptionVisible = True
        ' Makes the whole grid non-editable, which overrides mts1.ReadOnly = False above, so the
        ' grid only displays search results.
        Grid_Date.ReadOnly = True

    End Sub

    '/*******************************************************************************************************************/

    Private Sub Grid_Date_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Grid_Date.CurrentCellChanged

        ' Runs whenever the selection moves, including after a search refills tblDate, so the "[
        ' current / total ]" caption stays in step with the grid.
        If tblDate.Rows.Count = 0 Then
            Grid_Date.CaptionText = "検索結果　-　"
        Else
            Grid_Date.CaptionText = "検索結果　-　[ " & Format(Grid_Date.CurrentCell.RowNumber + 1, "#,###") _
                        & " / " & Format(tblDate.Rows.Count, "#,###") & " ]"
            ' Select highlights the whole row under the current cell, so the user sees which
            ' record is current.
            Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
        End If

    End Sub

    'ISBNは数字のみ入力
    Private Sub txt_No_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_No.KeyPress

        ' Chars compare as strings, so only "0" through "9" and Backspace get through. Any other
        ' typed key, letters or a hyphen for example, is dropped by setting Handled.
        If (e.KeyChar < "0" Or e.KeyChar > "9") _
         And e.KeyChar <> Chr(Keys.Back) Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Frm_122_Syosi_Load also calls this handler directly when criteria are already filled in, so
    ''' every check here applies to that automatic search too.
    ''' </summary>
    Private Sub Btn_Kensaku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Kensaku.Click

        ' The caption is reset before the checks, so a rejected search still leaves the old row
        ' count off the caption.
        Grid_Date.CaptionText = "検索結果 - "

        ' All seven criteria are tested. One non-empty box is enough for the search to go ahead.
        If txt_No.Text = "" And txt_BookName.Text = "" And txt_YomiBook.Text = "" And txt_Series.Text = "" And
                    txt_Author.Text = "" And txt_YomiAuthor.Text = "" And txt_Publish.Text = "" Then
            MessageBox.Show("検索条件を指定してから検索してください。",
                                    "検索確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        '2020日本語版追加

        If Len(txt_No.Text) > 0 And Len(txt_No.Text) < 9 Then
            ' ISBN lengths 1 to 8 are rejected and the box is cleared. Length 9 and above passes
            ' this check, for example 10 or 13 digits, and so does 0, meaning ISBN was not used.
            MessageBox.Show("入力されたISBNが正しくありません", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txt_No.Text = ""
            Me.Cursor = Cursors.Arrow
            Exit Sub
        End If

        ' NAC and JPN each run their own routine and return early. Only the other sources reach
        ' the default CreateDG_MeiboList path below.
        If rad_NAC.Checked = True Then

            Me.Cursor = Cursors.WaitCursor
            BOOKDATASEARCT_NAC()
            Me.Cursor = Cursors.Arrow

            Exit Sub

        ElseIf rad_JPN.Checked = True Then

            Me.Cursor = Cursors.WaitCursor

            ' Checks the even button of every pair, which btn_cancel_Click later turns into the
            ' value 1 in Label11 to Label15.
            RadioButton2.Checked = True                 '日十隠し機能追加
            RadioButton4.Checked = True
            RadioButton6.Checked = True
            RadioButton8.Checked = True
            RadioButton10.Checked = True

            CreateDG_MeiboList_JPN2()

            Me.Cursor = Cursors.Arrow

            Exit Sub

        End If

        Me.Cursor = Cursors.WaitCursor

        'SQL解析を作成して書影を閲覧

        CreateDG_MeiboList()
        ' If the first call leaves tblDate with no rows, CreateDG_MeiboList is called once more
        ' with the same criteria before the cursor is restored.
        If tblDate.Rows.Count = 0 Then
            CreateDG_MeiboList()
        End If

        Me.Cursor = Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Runs the NAC search that Btn_Kensaku_Click wraps with the wait cursor. Whether
    ''' CreateDG_MeiboList_NAC returns True or False, nothing more is done here.
    ''' </summary>
    Private Sub BOOKDATASEARCT_NAC()
        If Not CreateDG_MeiboList_NAC() Then

        End If
    End Sub
    '/*******************************************************************************************************************/

End Class
