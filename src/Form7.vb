''' <summary>
''' Shows a list of entries in an editable three-column grid and turns the edited grid back into one
''' string. The constructor splits each input string at "``" into the DataTable dt, and Form7_Load
''' later copies dt's columns and rows into DataGridView1, so dt must be filled before the form is
''' shown. When the close button is clicked and Txt_CtlName.Text is "txt_GaksyMatter", each row is
''' cleaned through ChrChng and rejoined with "``" into DataFromZoomedForm before the form closes.
''' The editing handler sets the input mode by column.
''' </summary>
Public Class Form7
    Private dataList As List(Of String)
    ''' <summary>
    ''' Set by Btn_閉じる_Click just before closing; it stays "" when Txt_CtlName.Text is anything
    ''' other than "txt_GaksyMatter" or when every row is blank.
    ''' </summary>
    Public Property DataFromZoomedForm As String

    ''' <summary>
    ''' Column order here fixes the grid's column order, which the editing handler relies on through
    ''' index 1.
    ''' </summary>
    Dim dt As New DataTable


    Public Sub New(data As List(Of String))
        InitializeComponent()

        '明細部初期設定
        dt.Columns.Add("GKenmei", GetType(String))
        dt.Columns.Add("GKenmeiKana", GetType(String))
        dt.Columns.Add("GKenmeiPage", GetType(String))

        'データ格納
        For i As Long = 0 To data.Count - 1
            Dim X_Gknmei As String = ""
            Dim X_Gknmeikana As String = ""
            Dim X_Pageinf As String = ""

            Dim X_data As String = data(CInt(i))
            ' Fields are split at "``" and taken by position, so "A`` ``C" gives title A, an
            ' empty kana and page C. A blank piece keeps its place but sets nothing, and a
            ' fourth non-blank piece would overwrite the page.
            Dim X_KugiriData() As String = Split(X_data, "``")
            Dim DataCnt As Integer = 0
            For r As Integer = 0 To X_KugiriData.Count - 1
                Dim X_Data2 As String = ""
                X_Data2 = X_KugiriData(r)
                If X_Data2 Is Nothing OrElse X_Data2.Trim = "" Then
                    DataCnt += 1
                    Continue For
                End If
                Select Case DataCnt
                    Case 0
                        X_Gknmei = X_Data2
                        DataCnt += 1
                    Case 1
                        X_Gknmeikana = X_Data2
                        DataCnt += 1
                    Case Else
                        X_Pageinf = X_Data2
                        DataCnt += 1
                End Select


            Next r
            ' One row is added per input string even when no piece is non-blank, giving three
            ' empty cells; a trailing "``", as the close button writes, only yields a blank last
            ' piece that is skipped.
            dt.Rows.Add(X_Gknmei, X_Gknmeikana, X_Pageinf)
        Next i

    End Sub
    ''' <summary>
    ''' Returns 1 once a byte in a Shift_JIS double-byte lead range is found, 0 on an exception, and
    ''' otherwise the Integer default 0 by falling off the end; single-byte half-width katakana
    ''' (0xA1–0xDF) do not count, so "ｱ" gives 0.
    ''' </summary>
    Private Function 全角文字_Check(ByVal In_Data As String) As Integer
        Try
            Dim enc = System.Text.Encoding.GetEncoding("Shift_JIS")
            Dim bs = enc.GetBytes(In_Data)
            Dim is_ok = False
            For Each b In bs
                If b >= &H81 AndAlso b <= &H9F OrElse b >= &HE0 AndAlso b <= &HFC Then
                    '全角文字が含まれていたら警告して"True"が返される
                    is_ok = True
                    Exit For
                End If
            Next
            If is_ok Then
                Return 1
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Replaces each character equal to Chchr with Chgchr, then tests the narrowed form of the
    ''' others, so both "," and "，" become a space and both "'" and "＇" are dropped. Other
    ''' characters are kept unnarrowed, so "Ａ，Ｂ" gives "Ａ Ｂ". Empty or Nothing input gives "", as
    ''' does an exception.
    ''' </summary>
    Private Function ChrChng(ByVal Instring As String, ByVal Chchr As String, ByVal Chgchr As String) As String
        Dim StrLenB As Long
        Dim Cnt As Long
        Dim Wkstr As String
        Dim strOut As String

        StrLenB = Len(Instring)
        Try
            If StrLenB = 0 Then
                ChrChng = ""
                Exit Function
            End If

            strOut = ""
            Wkstr = ""
            For Cnt = 1 To StrLenB
                Wkstr = Mid(Instring, CInt(Cnt), 1)

                If Wkstr = Chchr Then
                    strOut = strOut & Chgchr
                Else
                    Select Case StrConv(Wkstr, VbStrConv.Narrow, 0)
                        Case ","
                            strOut = strOut & " "
                        Case "'"
                            strOut = strOut & ""
                        Case Else
                            strOut = strOut & Wkstr
                    End Select
                End If
            Next Cnt

            ChrChng = strOut

            Exit Function

        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ChrChng = ""

            Exit Function
        Finally

        End Try
    End Function


    Private Sub Btn_閉じる_Click(sender As Object, e As EventArgs) Handles Btn_閉じる.Click

        Dim HOST_DETAIL As String = ""
        Dim HOST_DETAIL_TOTAL As String = ""
        Dim HOST_DETAIL_FLG As Boolean = True

        '※フォーカスが発生している状態のデータをViewに書き込み(MyDataTable)。
        If DataGridView1.IsCurrentCellInEditMode Then DataGridView1.EndEdit()

        Select Case Txt_CtlName.Text
            Case "txt_GaksyMatter"

                For Each Grid As DataGridViewRow In DataGridView1.Rows
                    HOST_DETAIL = ""
                    ' The flag stays True only while every cell of the row is blank, which drops
                    ' all-blank rows such as the grid's empty new row.
                    HOST_DETAIL_FLG = True

                    For Each Cell As DataGridViewCell In Grid.Cells
                        If String.IsNullOrEmpty(Convert.ToString(Cell.Value)) = False Then
                            '半角にしてから全角変換
                            Dim ckchar As String = ChrChng(Cell.Value, "／", "/")
                            HOST_DETAIL &= ckchar.Trim
                            If String.IsNullOrEmpty(ckchar.Trim) = False Then
                                HOST_DETAIL_FLG = False
                                HOST_DETAIL &= "``"
                            Else
                                ' A blank cell is written as " ``" so it keeps its position; the
                                ' constructor skips such blank pieces, so the field order survives
                                ' a round trip.
                                HOST_DETAIL &= Space(1) & "``"
                            End If
                        Else
                            HOST_DETAIL &= Space(1) & "``"
                        End If
                    Next
                    If HOST_DETAIL_FLG = False Then
                        ' Rows are appended with no separator beyond each row's trailing "``", so
                        ' a row A, B, C adds "A``B``C``".
                        HOST_DETAIL_TOTAL &= HOST_DETAIL
                    End If
                Next

        End Select
        'Repaint=再描画
        Me.Refresh()

        DataFromZoomedForm = HOST_DETAIL_TOTAL   ' データをプロパティに設定
        Me.Close()  ' 拡大したフォームを閉じる
    End Sub

    Private Sub Form7_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The handler assigns ImeMode to the text box the grid shows for editing, by column.
        AddHandler DataGridView1.EditingControlShowing, AddressOf DataGridView1_EditingControlShowing

        AutoSizeMode = AutoSizeMode.GrowOnly
        AutoSize = True


        'DATAGRIDVIEW項目設定(Headerスタイル設定)
        Dim styleHeader As New DataGridViewCellStyle()
        styleHeader.Font = New Font("Arial", 12.0F, FontStyle.Bold)
        styleHeader.ForeColor = Color.White
        styleHeader.BackColor = Color.Gray
        'DATAGRIDVIEW項目設定(Bodyスタイル設定)
        Dim styleRow As New DataGridViewCellStyle()
        styleRow.Font = New Font("ＭＳ ゴシック", 12.0F, FontStyle.Regular)
        styleRow.ForeColor = Color.Black
        styleRow.BackColor = Color.White


        'DataGridの初期設定（Mono の DataGridView は表を結び付けると新しい行の追加で例外になり、
        '列の自動サイズが有効なまま列を足しても例外になるので、列と行を直接入れてから自動サイズにする）
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        For Each dc As DataColumn In dt.Columns
            DataGridView1.Columns.Add(dc.ColumnName, dc.ColumnName)
        Next
        For Each dr As DataRow In dt.Rows
            ' ItemArray holds values in dt's column order, so each value lands under the matching
            ' grid column.
            DataGridView1.Rows.Add(dr.ItemArray)
        Next
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        '必要に応じてDataGridの各列の設定をする
        DataGridView1.Columns("GKenmei").Width = 150
        DataGridView1.Columns("GKenmei").ReadOnly = False
        DataGridView1.Columns("GKenmei").HeaderText = "学習件名"
        DataGridView1.Columns("GKenmei").HeaderCell.Style.ApplyStyle(styleHeader)
        DataGridView1.Columns("GKenmei").DefaultCellStyle.ApplyStyle(styleRow)

        DataGridView1.Columns("GKenmeiKana").Width = 150
        DataGridView1.Columns("GKenmeiKana").ReadOnly = False
        DataGridView1.Columns("GKenmeiKana").HeaderText = "学習件名(カナ)"
        DataGridView1.Columns("GKenmeiKana").HeaderCell.Style.ApplyStyle(styleHeader)
        DataGridView1.Columns("GKenmeiKana").DefaultCellStyle.ApplyStyle(styleRow)

        DataGridView1.Columns("GKenmeiPage").Width = 150
        DataGridView1.Columns("GKenmeiPage").ReadOnly = False
        DataGridView1.Columns("GKenmeiPage").HeaderText = "ページ情報"
        DataGridView1.Columns("GKenmeiPage").HeaderCell.Style.ApplyStyle(styleHeader)
        DataGridView1.Columns("GKenmeiPage").DefaultCellStyle.ApplyStyle(styleRow)


        'DataGridを再描画させる
        DataGridView1.Invalidate()
    End Sub

    Private Sub Form7_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' マージン設定
        Dim marginX As Integer = 10 ' 右からのマージン
        Dim marginY As Integer = 10 ' 下からのマージン

        ' ボタンの位置を調整
        Btn_閉じる.Left = Me.ClientSize.Width - Btn_閉じる.Width - marginX
        Btn_閉じる.Top = Me.ClientSize.Height - Btn_閉じる.Height - marginY

        '文字サイズの固定
        Btn_閉じる.AutoSize = False
        ' Fixes the button at 104 by 24 so its size does not follow its text.
        Btn_閉じる.Width = 104
        Btn_閉じる.Height = 24


    End Sub

    Private Sub DataGridView1_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing
        ' ふりがなの列で日本語入力オンに設定する
        If DataGridView1.CurrentCell.ColumnIndex = 1 Then
            Dim textBox As TextBox = TryCast(e.Control, TextBox)
            If textBox IsNot Nothing Then
                textBox.ImeMode = ImeMode.Katakana
            End If
        Else

            Dim textBox As TextBox = TryCast(e.Control, TextBox)
            If textBox IsNot Nothing Then
                textBox.ImeMode = ImeMode.On
            End If

        End If
    End Sub


End Class
