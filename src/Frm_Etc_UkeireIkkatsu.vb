''' <summary>
''' A modal settings form that lets the user choose which display items are shown and edit their
''' widths, then saves the item table to a text file. Before showing it, the caller passes in the
''' item table, display arrays and connection string through the properties. Load binds that table
''' to the grid. Save copies the checklist state into IntDisp and writes the table to DgKoumoku.txt.
''' Cancel only raises a flag, which the caller reads back through PpBlCancel. SubTblGet separately
''' builds a book query and loads its result into DtUkeire, which is exposed as PpDtable.
''' </summary>
Public Class Frm_Etc_UkeireIkkatsu
    'クラス モジュールレベル変数------------------------------------------------------------✢
    Private CDb As ClsDbs
    ''' <summary>
    ''' Starts as an empty table so PpDtable never returns Nothing before SubTblGet or the setter
    ''' replaces it.
    ''' </summary>
    Private DtUkeire As DataTable = New DataTable
    Private ConnStr As String
    Private StrSql As String
    Private StrSelKoumoku As String
    ''' <summary>
    ''' Each of the three default arrays has 51 slots, indices 0 to 50. IntDisp stores 1 for a
    ''' checked list position and 0 for an unchecked one, by item index.
    ''' </summary>
    Private IntDisp(50) As Integer
    Private StrDispHTitle(50) As String
    Private IntDispWidth(50) As Integer
    ''' <summary>
    ''' Must have at least four columns, because Load styles columns 2 and 3 and the save writes
    ''' columns 0 to 3 of every row.
    ''' </summary>
    Private DtKoumoku As DataTable     '表示項目と幅を格納
    ''' <summary>
    ''' Load resets this to False and only the Cancel button sets it to True, so closing by Save or
    ''' by the window's close box both leave it False.
    ''' </summary>
    Private BlCancel As Boolean
    '****************************************************************8
    'プロパティ
    Public Property PpConn() As String
        Get
            PpConn = ConnStr
        End Get
        Set(ByVal Value As String)
            ConnStr = Value
        End Set
    End Property

    ''' <summary>
    ''' Arrays are reference types, so the getter and setter share the same array with the caller.
    ''' Values written by the Save button are therefore visible in the caller's array without
    ''' reading the property again.
    ''' </summary>
    Public Property PpIntDisp() As Integer()
        Get
            PpIntDisp = IntDisp
        End Get
        Set(ByVal Value() As Integer)
            IntDisp = Value
        End Set
    End Property

    Public Property PpStrDispHTitle() As String()
        Get
            PpStrDispHTitle = StrDispHTitle
        End Get
        Set(ByVal Value() As String)
            StrDispHTitle = Value
        End Set
    End Property

    Public Property PpIntDispWidth() As Integer()
        Get
            PpIntDispWidth = IntDispWidth
        End Get
        Set(ByVal value() As Integer)
            IntDispWidth = value
        End Set
    End Property

    Public Property PpDtKoumoku() As DataTable
        Get
            PpDtKoumoku = DtKoumoku
        End Get
        Set(ByVal value As DataTable)
            DtKoumoku = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only: it is set inside the form, by Load and the Cancel button.
    ''' </summary>
    Public ReadOnly Property PpBlCancel() As Boolean
        Get
            PpBlCancel = BlCancel
        End Get
    End Property

    Public Property PpDtable() As DataTable
        Get
            PpDtable = DtUkeire
        End Get
        Set(ByVal value As DataTable)
            DtUkeire = value
        End Set
    End Property

    '****************************************************************8
    'イベント

    '-----------------------------------------------------------------
    'タイトル:Frm_Etc_UkeireIkkatsu_Load
    '-----------------------------------------------------------------
    Private Sub Frm_Etc_UkeireIkkatsu_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The list is emptied on every load, so the Save and check buttons act only on items added
        ' after this point.
        ChkLB1.Items.Clear()

        ' DtKoumoku must be set before the form is shown; if it is Nothing, the grid has no
        ' columns and the Item(2) lookups below fail.
        DgKoumoku.DataSource = DtKoumoku
        For Each col As DataGridViewColumn In DgKoumoku.Columns
            ' Applied to every bound column, so the font follows whatever columns DtKoumoku has.
            col.DefaultCellStyle.Font = New Font("ＭＳ ゴシック", 12)
        Next

        ' Column 2 is tinted and right-aligned, and column 3 (the width column checked in
        ' CellValidated) is right-aligned too.
        DgKoumoku.Columns.Item(2).DefaultCellStyle.BackColor = Color.AliceBlue
        DgKoumoku.Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DgKoumoku.Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        BlCancel = False
    End Sub
    '****************************************************************8
    'サブルーチン

    '-----------------------------------------------------------------
    'タイトル:SubTblGet
    '-----------------------------------------------------------------
    Private Sub SubTblGet()

        ' Fetches every book joined to its detail row where both the 除籍 and 不明図書 flags equal 10,
        ' sorted by 登録番号. Most text columns are wrapped in ISNULL so they come back as '' rather
        ' than NULL. Numeric columns such as 版年, 本体価格, 価格, 除籍番号 and 不明図書回数 turn 0 into NULL. 媒体種別
        ' joins code and name with ':'; for example, code '01' with a null name gives '01:', while
        ' both empty gives ':' and is replaced by ''. 登録番号 is selected a second time as 旧登録番号.
        StrSql = "SELECT Ｔ＿図書.選択," & vbCrLf &
                 "ISNULL(Ｔ＿図書詳細.ISBN,'') As ISBN, " & vbCrLf &
                 "Ｔ＿図書.登録番号, " & vbCrLf &
                 "Ｔ＿図書.受入日, " & vbCrLf &
                 "  " & vbCrLf &
                 "ISNULL(Ｔ＿図書詳細.書名,'') AS 書名," & vbCrLf &
                 vbCrLf &
                 "        IsNull(Ｔ＿図書詳細.書名かな,'') As 書名かな, " & vbCrLf &
                 "        IsNull(Ｔ＿図書詳細.副書名,'') As 副書名, " & vbCrLf &
                 "        IsNull(Ｔ＿図書詳細.副書名かな,'') As 副書名かな, " & vbCrLf &
                 "        IsNull(Ｔ＿図書詳細.叢書名等,'') As 叢書名等, " & vbCrLf &
                 "        IsNull(Ｔ＿図書詳細.叢書名等かな,'') AS 叢書名等かな, " & vbCrLf &
                 "        IsNull(Ｔ＿図書詳細.著者名,'') AS 著者名, " & vbCrLf &
                 "        IsNull(Ｔ＿図書詳細.著者名かな,'') AS 著者名かな, " & vbCrLf &
                 vbCrLf &
                 "(CASE WHEN(ISNULL(Ｔ＿図書.媒体種別CD,'') + ':' + ISNULL(Ｔ＿図書.媒体種別,''))=':'THEN '' ELSE (ISNULL(Ｔ＿図書.媒体種別CD,'') + ':' + ISNULL(Ｔ＿図書.媒体種別,''))END)AS 媒体種別, " & vbCrLf & vbCrLf &
                 vbCrLf &
                 vbCrLf &
                 "ISNULL(Ｔ＿図書.分類記号,'') As 分類記号, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.図書記号,'') AS 図書記号, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.巻冊記号,'') As 巻冊記号, " & vbCrLf &
                 "ISNULL(Ｔ＿図書詳細.出版社,'') As 出版社, " & vbCrLf &
                 "(CASE WHEN Ｔ＿図書詳細.版年=0 THEN Null ELSE Ｔ＿図書詳細.版年 END) AS 版年, " & vbCrLf &
                 "ISNULL(Ｔ＿図書詳細.頁数,'') AS 頁数, " & vbCrLf &
                 "ISNULL(Ｔ＿図書詳細.判型,'') AS 判型, " & vbCrLf &
                 "(CASE WHEN Ｔ＿図書詳細.本体価格=0 THEN Null ELSE Ｔ＿図書詳細.本体価格 END) AS 本体価格, " & vbCrLf &
                 "Ｔ＿図書詳細.TRCMARCNO, " & vbCrLf &
                 "ISNULL(Ｔ＿図書詳細.内容紹介,'') As 内容紹介, " & vbCrLf &
                 "ISNULL(Ｔ＿図書詳細.件名,'') as 件名, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.財源,'') AS 財源, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.受入先,'') As 受入先, " & vbCrLf &
                 "(CASE WHEN Ｔ＿図書.価格=0 THEN Null ELSE Ｔ＿図書.価格 END) AS 価格, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.保管場所,'') As 保管場所, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.別置記号,'') As 別置記号, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.備考,'') As 備考, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.付記事項,'') As 付記事項, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.注記,'') As 注記, " & vbCrLf &
                 "Ｔ＿図書.除籍フラグ, " & vbCrLf &
                 "Ｔ＿図書.除籍年月日, " & vbCrLf &
                 "(CASE WHEN Ｔ＿図書.除籍番号=0 THEN Null ELSE Ｔ＿図書.除籍番号 END) AS 除籍番号, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.除籍理由,'') As 除籍理由, " & vbCrLf &
                 "Ｔ＿図書.不明図書フラグ, " & vbCrLf &
                 "Ｔ＿図書.不明日, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.不明理由,'') As 不明理由, " & vbCrLf &
                 "(CASE WHEN Ｔ＿図書.不明図書回数=0 THEN Null ELSE Ｔ＿図書.不明図書回数 END) AS 不明図書回数, " & vbCrLf &
                 "Ｔ＿図書.帯出禁止フラグ, " & vbCrLf &
                 "Ｔ＿図書.バーコード印刷済フラグ, " & vbCrLf &
                 "ISNULL(Ｔ＿図書.任意項目,'') as 任意項目, " & vbCrLf &
                 "Ｔ＿図書.ID, " & vbCrLf &
                 "Ｔ＿図書.登録番号 AS 旧登録番号, " & vbCrLf &
                 "Ｔ＿図書.背ラベル印刷済フラグ " & vbCrLf &
                 " , ISNULL(Ｔ＿図書詳細.[学習件名],'') as 学習件名" & vbCrLf &
                 " , ISNULL(Ｔ＿図書詳細.利用対象,'') as 利用対象" & vbCrLf &
                 "FROM Ｔ＿図書 INNER JOIN Ｔ＿図書詳細 ON Ｔ＿図書.ID = Ｔ＿図書詳細.ID " & vbCrLf &
                 "WHERE Ｔ＿図書.除籍フラグ = 10 AND Ｔ＿図書.不明図書フラグ = 10 " & vbCrLf &
                 "ORDER BY Ｔ＿図書.登録番号" & vbCrLf

        ' The connection is opened and closed by ClsDbs as needed; the Using block disposes it
        ' once the read is done.
        Using Cn As System.Data.SqlClient.SqlConnection = New SqlClient.SqlConnection       'using内で生成したオブジェクトはusingを抜けると確実に破棄される
            Cn.ConnectionString = ConnStr
            CDb = New ClsDbs(StrSql)        'ClsDbsクラスのインスタンス生成、コンストラクタへSQL文を渡す
            CDb.PConn = Cn  'プロパティにコネクションを渡す
            CDb.Read()      'ClsDbsクラスのREADメソッドを実行します
            ' Copy gives DtUkeire its own structure and rows, independent of the table held by
            ' CDb.
            DtUkeire = CDb.PTable.Copy
        End Using
    End Sub
    '****************************************************************8
    'イベントハンドラ
    '-----------------------------------------------------------------
    'タイトル:BtnHozon_Click
    '-----------------------------------------------------------------
    Private Sub BtnHozon_Click(sender As Object, e As EventArgs) Handles BtnHozon.Click
        Dim StrFileName As String
        Dim Strline As String

        ' Positions map one to one: list item i sets IntDisp(i). With the default 51-slot array, a
        ' list longer than 51 items would throw at index 51.
        For i As Integer = 0 To ChkLB1.Items.Count - 1
            If ChkLB1.GetItemChecked(i) Then
                IntDisp(i) = 1
            Else
                IntDisp(i) = 0
            End If
        Next

        ' The file sits beside the executable and is overwritten on each save.
        StrFileName = Application.StartupPath & "\DgKoumoku.txt"

        ' Shift_JIS encoding keeps the Japanese item names readable by code that reads the file
        ' back in that encoding.
        Using sw As IO.StreamWriter = New IO.StreamWriter(StrFileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
            For i As Integer = 0 To DtKoumoku.Rows.Count - 1
                ' Each row becomes one line of its first four column values joined by commas, with
                ' no quoting. For example, a row with values True, 書名, 1, 120 is written as
                ' True,書名,1,120.
                Strline = DtKoumoku.Rows(i)(0).ToString
                Strline = Strline & "," & DtKoumoku.Rows(i)(1).ToString
                Strline = Strline & "," & DtKoumoku.Rows(i)(2).ToString
                Strline = Strline & "," & DtKoumoku.Rows(i)(3).ToString
                sw.WriteLine(Strline)
            Next

        End Using
        ' BlCancel stays False here, so the caller can tell a save from a cancel.
        Me.Close()
    End Sub

    '-----------------------------------------------------------------
    'タイトル:BtnCancel_Click
    '-----------------------------------------------------------------
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        ' Set before closing so the flag is already True when the caller reads PpBlCancel after
        ' the dialog returns.
        BlCancel = True
        Me.Close()
    End Sub
    '-----------------------------------------------------------------
    'タイトル:BtnCk_Click
    '-----------------------------------------------------------------
    Private Sub BtnCk_Click(sender As Object, e As EventArgs) Handles BtnCk.Click
        Dim i As Integer
        For i = 0 To ChkLB1.Items.Count - 1
            ChkLB1.SetItemChecked(i, True)
        Next

        ' Column 0 of each grid row is set to True, which checks the row's display item in the
        ' bound table.
        For i = 0 To DgKoumoku.Rows.Count - 1
            DgKoumoku.Item(0, i).Value = True
        Next
    End Sub
    '-----------------------------------------------------------------
    'タイトル:BtnUnCk_Click
    '-----------------------------------------------------------------
    Private Sub BtnUnCk_Click(sender As Object, e As EventArgs) Handles BtnUnCk.Click
        Dim i As Integer
        For i = 0 To ChkLB1.Items.Count - 1
            ' Index 0 is skipped in both loops, so the first list item and the first grid row keep
            ' their checked state after this button.
            If i > 0 Then
                ChkLB1.SetItemChecked(i, False)
            End If
        Next

        For i = 0 To DgKoumoku.Rows.Count - 1
            If i > 0 Then
                DgKoumoku.Item(0, i).Value = False
            End If
        Next
    End Sub
    '-----------------------------------------------------------------
    'タイトル:DgKoumoku_CellValidated
    '-----------------------------------------------------------------
    Private Sub DgKoumoku_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DgKoumoku.CellValidated, DgKoumoku.CellEndEdit
        ' The check uses CurrentCell rather than the event's row index, so it acts on whichever
        ' cell is current when either event fires.
        If e.ColumnIndex = 3 Then
            ' An empty or non-numeric new width becomes 0. MaxInputLength 3 keeps typed widths at
            ' 999 or less. CellEndEdit runs this too, as Mono raises CellValidated before it stores
            ' the edit.
            If IsNumeric(DgKoumoku.CurrentCell.Value) = False Then
                DgKoumoku.CurrentCell.Value = 0
            End If
        End If
    End Sub
End Class
