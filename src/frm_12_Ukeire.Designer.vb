<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_12_Ukeire
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbl_Code = New System.Windows.Forms.Label()
        Me.txt_Code = New System.Windows.Forms.TextBox()
        Me.lbl_ISBN = New System.Windows.Forms.Label()
        Me.txt_ISBN = New System.Windows.Forms.TextBox()
        Me.lbl_BookName = New System.Windows.Forms.Label()
        Me.txt_BookName = New System.Windows.Forms.TextBox()
        Me.lbl_BookName_Y = New System.Windows.Forms.Label()
        Me.txt_BookName_Y = New System.Windows.Forms.TextBox()
        Me.lbl_Copy = New System.Windows.Forms.Label()
        Me.txt_Copy = New System.Windows.Forms.TextBox()
        Me.lbl_Copy_Y = New System.Windows.Forms.Label()
        Me.txt_Copy_Y = New System.Windows.Forms.TextBox()
        Me.lbl_Author = New System.Windows.Forms.Label()
        Me.txt_Author = New System.Windows.Forms.TextBox()
        Me.lbl_Author_Y = New System.Windows.Forms.Label()
        Me.txt_Author_Y = New System.Windows.Forms.TextBox()
        Me.lbl_Series = New System.Windows.Forms.Label()
        Me.txt_Series = New System.Windows.Forms.TextBox()
        Me.lbl_Series_Y = New System.Windows.Forms.Label()
        Me.txt_Series_Y = New System.Windows.Forms.TextBox()
        Me.lbl_Publish = New System.Windows.Forms.Label()
        Me.cmb_Publish = New System.Windows.Forms.ComboBox()
        Me.lbl_Year = New System.Windows.Forms.Label()
        Me.txt_Year = New System.Windows.Forms.TextBox()
        Me.lbl_Cost = New System.Windows.Forms.Label()
        Me.txt_Cost = New System.Windows.Forms.TextBox()
        Me.lbl_Price = New System.Windows.Forms.Label()
        Me.txt_Price = New System.Windows.Forms.TextBox()
        Me.lbl_Page = New System.Windows.Forms.Label()
        Me.txt_Page = New System.Windows.Forms.TextBox()
        Me.lbl_Size = New System.Windows.Forms.Label()
        Me.txt_Size = New System.Windows.Forms.TextBox()
        Me.lbl_Baitai = New System.Windows.Forms.Label()
        Me.cob_Baitai = New System.Windows.Forms.ComboBox()
        Me.lbl_Kigou = New System.Windows.Forms.Label()
        Me.txt_Kigou = New System.Windows.Forms.TextBox()
        Me.lbl_Bunrui = New System.Windows.Forms.Label()
        Me.txt_Bunrui = New System.Windows.Forms.TextBox()
        Me.lbl_Tosyo = New System.Windows.Forms.Label()
        Me.txt_Tosyo = New System.Windows.Forms.TextBox()
        Me.lbl_Kansatu = New System.Windows.Forms.Label()
        Me.txt_Kansatu = New System.Windows.Forms.TextBox()
        Me.lbl_Matter = New System.Windows.Forms.Label()
        Me.txt_Matter = New System.Windows.Forms.TextBox()
        Me.lbl_Content = New System.Windows.Forms.Label()
        Me.txt_Content = New System.Windows.Forms.TextBox()
        Me.lbl_Fuki = New System.Windows.Forms.Label()
        Me.txt_Fuki = New System.Windows.Forms.TextBox()
        Me.lbl_cyuki = New System.Windows.Forms.Label()
        Me.txt_cyuki = New System.Windows.Forms.TextBox()
        Me.lbl_Bikou = New System.Windows.Forms.Label()
        Me.txt_Bikou = New System.Windows.Forms.TextBox()
        Me.lbl_GaksyMatter = New System.Windows.Forms.Label()
        Me.txt_GaksyMatter = New System.Windows.Forms.TextBox()
        Me.btn_GaksyMatter = New System.Windows.Forms.Button()
        Me.lbl_RiyoTaisyo = New System.Windows.Forms.Label()
        Me.txt_RiyoTaisyo = New System.Windows.Forms.TextBox()
        Me.lbl_MARC = New System.Windows.Forms.Label()
        Me.txt_MARC = New System.Windows.Forms.TextBox()
        Me.lbl_No = New System.Windows.Forms.Label()
        Me.txt_No = New System.Windows.Forms.TextBox()
        Me.lbl_BookName2 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.lbl_YomiBook = New System.Windows.Forms.Label()
        Me.txt_YomiBook = New System.Windows.Forms.TextBox()
        Me.lbl_Series2 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.lbl_Author2 = New System.Windows.Forms.Label()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.lbl_YomiAuthor = New System.Windows.Forms.Label()
        Me.txt_YomiAuthor = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btn_Syosi = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_Code
        '
        Me.lbl_Code.BackColor = System.Drawing.Color.Blue
        Me.lbl_Code.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Code.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Code.ForeColor = System.Drawing.Color.White
        Me.lbl_Code.Location = New System.Drawing.Point(12, 12)
        Me.lbl_Code.Name = "lbl_Code"
        Me.lbl_Code.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Code.TabIndex = 101
        Me.lbl_Code.Text = "登録番号"
        Me.lbl_Code.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Code
        '
        Me.txt_Code.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Code.Location = New System.Drawing.Point(136, 12)
        Me.txt_Code.Name = "txt_Code"
        Me.txt_Code.Size = New System.Drawing.Size(320, 23)
        Me.txt_Code.TabIndex = 0
        '
        'lbl_ISBN
        '
        Me.lbl_ISBN.BackColor = System.Drawing.Color.Blue
        Me.lbl_ISBN.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_ISBN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_ISBN.ForeColor = System.Drawing.Color.White
        Me.lbl_ISBN.Location = New System.Drawing.Point(12, 42)
        Me.lbl_ISBN.Name = "lbl_ISBN"
        Me.lbl_ISBN.Size = New System.Drawing.Size(120, 24)
        Me.lbl_ISBN.TabIndex = 103
        Me.lbl_ISBN.Text = "ISBN"
        Me.lbl_ISBN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_ISBN
        '
        Me.txt_ISBN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_ISBN.Location = New System.Drawing.Point(136, 42)
        Me.txt_ISBN.Name = "txt_ISBN"
        Me.txt_ISBN.Size = New System.Drawing.Size(320, 23)
        Me.txt_ISBN.TabIndex = 1
        '
        'lbl_BookName
        '
        Me.lbl_BookName.BackColor = System.Drawing.Color.Blue
        Me.lbl_BookName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_BookName.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_BookName.ForeColor = System.Drawing.Color.White
        Me.lbl_BookName.Location = New System.Drawing.Point(12, 72)
        Me.lbl_BookName.Name = "lbl_BookName"
        Me.lbl_BookName.Size = New System.Drawing.Size(120, 24)
        Me.lbl_BookName.TabIndex = 105
        Me.lbl_BookName.Text = "資料名"
        Me.lbl_BookName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_BookName
        '
        Me.txt_BookName.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_BookName.Location = New System.Drawing.Point(136, 72)
        Me.txt_BookName.Name = "txt_BookName"
        Me.txt_BookName.Size = New System.Drawing.Size(320, 23)
        Me.txt_BookName.TabIndex = 2
        '
        'lbl_BookName_Y
        '
        Me.lbl_BookName_Y.BackColor = System.Drawing.Color.Blue
        Me.lbl_BookName_Y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_BookName_Y.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_BookName_Y.ForeColor = System.Drawing.Color.White
        Me.lbl_BookName_Y.Location = New System.Drawing.Point(12, 102)
        Me.lbl_BookName_Y.Name = "lbl_BookName_Y"
        Me.lbl_BookName_Y.Size = New System.Drawing.Size(120, 24)
        Me.lbl_BookName_Y.TabIndex = 107
        Me.lbl_BookName_Y.Text = "資料名カナ"
        Me.lbl_BookName_Y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_BookName_Y
        '
        Me.txt_BookName_Y.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_BookName_Y.Location = New System.Drawing.Point(136, 102)
        Me.txt_BookName_Y.Name = "txt_BookName_Y"
        Me.txt_BookName_Y.Size = New System.Drawing.Size(320, 23)
        Me.txt_BookName_Y.TabIndex = 3
        '
        'lbl_Copy
        '
        Me.lbl_Copy.BackColor = System.Drawing.Color.Blue
        Me.lbl_Copy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Copy.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Copy.ForeColor = System.Drawing.Color.White
        Me.lbl_Copy.Location = New System.Drawing.Point(12, 132)
        Me.lbl_Copy.Name = "lbl_Copy"
        Me.lbl_Copy.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Copy.TabIndex = 109
        Me.lbl_Copy.Text = "副書名"
        Me.lbl_Copy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Copy
        '
        Me.txt_Copy.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Copy.Location = New System.Drawing.Point(136, 132)
        Me.txt_Copy.Name = "txt_Copy"
        Me.txt_Copy.Size = New System.Drawing.Size(320, 23)
        Me.txt_Copy.TabIndex = 4
        '
        'lbl_Copy_Y
        '
        Me.lbl_Copy_Y.BackColor = System.Drawing.Color.Blue
        Me.lbl_Copy_Y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Copy_Y.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Copy_Y.ForeColor = System.Drawing.Color.White
        Me.lbl_Copy_Y.Location = New System.Drawing.Point(12, 162)
        Me.lbl_Copy_Y.Name = "lbl_Copy_Y"
        Me.lbl_Copy_Y.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Copy_Y.TabIndex = 111
        Me.lbl_Copy_Y.Text = "副書名カナ"
        Me.lbl_Copy_Y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Copy_Y
        '
        Me.txt_Copy_Y.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Copy_Y.Location = New System.Drawing.Point(136, 162)
        Me.txt_Copy_Y.Name = "txt_Copy_Y"
        Me.txt_Copy_Y.Size = New System.Drawing.Size(320, 23)
        Me.txt_Copy_Y.TabIndex = 5
        '
        'lbl_Author
        '
        Me.lbl_Author.BackColor = System.Drawing.Color.Blue
        Me.lbl_Author.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Author.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Author.ForeColor = System.Drawing.Color.White
        Me.lbl_Author.Location = New System.Drawing.Point(12, 192)
        Me.lbl_Author.Name = "lbl_Author"
        Me.lbl_Author.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Author.TabIndex = 113
        Me.lbl_Author.Text = "著者名"
        Me.lbl_Author.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Author
        '
        Me.txt_Author.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Author.Location = New System.Drawing.Point(136, 192)
        Me.txt_Author.Name = "txt_Author"
        Me.txt_Author.Size = New System.Drawing.Size(320, 23)
        Me.txt_Author.TabIndex = 6
        '
        'lbl_Author_Y
        '
        Me.lbl_Author_Y.BackColor = System.Drawing.Color.Blue
        Me.lbl_Author_Y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Author_Y.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Author_Y.ForeColor = System.Drawing.Color.White
        Me.lbl_Author_Y.Location = New System.Drawing.Point(12, 222)
        Me.lbl_Author_Y.Name = "lbl_Author_Y"
        Me.lbl_Author_Y.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Author_Y.TabIndex = 115
        Me.lbl_Author_Y.Text = "著者名カナ"
        Me.lbl_Author_Y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Author_Y
        '
        Me.txt_Author_Y.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Author_Y.Location = New System.Drawing.Point(136, 222)
        Me.txt_Author_Y.Name = "txt_Author_Y"
        Me.txt_Author_Y.Size = New System.Drawing.Size(320, 23)
        Me.txt_Author_Y.TabIndex = 7
        '
        'lbl_Series
        '
        Me.lbl_Series.BackColor = System.Drawing.Color.Blue
        Me.lbl_Series.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Series.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Series.ForeColor = System.Drawing.Color.White
        Me.lbl_Series.Location = New System.Drawing.Point(12, 252)
        Me.lbl_Series.Name = "lbl_Series"
        Me.lbl_Series.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Series.TabIndex = 117
        Me.lbl_Series.Text = "叢書名"
        Me.lbl_Series.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Series
        '
        Me.txt_Series.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Series.Location = New System.Drawing.Point(136, 252)
        Me.txt_Series.Name = "txt_Series"
        Me.txt_Series.Size = New System.Drawing.Size(320, 23)
        Me.txt_Series.TabIndex = 8
        '
        'lbl_Series_Y
        '
        Me.lbl_Series_Y.BackColor = System.Drawing.Color.Blue
        Me.lbl_Series_Y.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Series_Y.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Series_Y.ForeColor = System.Drawing.Color.White
        Me.lbl_Series_Y.Location = New System.Drawing.Point(12, 282)
        Me.lbl_Series_Y.Name = "lbl_Series_Y"
        Me.lbl_Series_Y.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Series_Y.TabIndex = 119
        Me.lbl_Series_Y.Text = "叢書名カナ"
        Me.lbl_Series_Y.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Series_Y
        '
        Me.txt_Series_Y.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Series_Y.Location = New System.Drawing.Point(136, 282)
        Me.txt_Series_Y.Name = "txt_Series_Y"
        Me.txt_Series_Y.Size = New System.Drawing.Size(320, 23)
        Me.txt_Series_Y.TabIndex = 9
        '
        'lbl_Publish
        '
        Me.lbl_Publish.BackColor = System.Drawing.Color.Blue
        Me.lbl_Publish.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Publish.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Publish.ForeColor = System.Drawing.Color.White
        Me.lbl_Publish.Location = New System.Drawing.Point(12, 312)
        Me.lbl_Publish.Name = "lbl_Publish"
        Me.lbl_Publish.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Publish.TabIndex = 121
        Me.lbl_Publish.Text = "出版社"
        Me.lbl_Publish.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmb_Publish
        '
        Me.cmb_Publish.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmb_Publish.Location = New System.Drawing.Point(136, 312)
        Me.cmb_Publish.Name = "cmb_Publish"
        Me.cmb_Publish.Size = New System.Drawing.Size(320, 23)
        Me.cmb_Publish.TabIndex = 10
        '
        'lbl_Year
        '
        Me.lbl_Year.BackColor = System.Drawing.Color.Blue
        Me.lbl_Year.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Year.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Year.ForeColor = System.Drawing.Color.White
        Me.lbl_Year.Location = New System.Drawing.Point(12, 342)
        Me.lbl_Year.Name = "lbl_Year"
        Me.lbl_Year.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Year.TabIndex = 123
        Me.lbl_Year.Text = "出版年"
        Me.lbl_Year.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Year
        '
        Me.txt_Year.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Year.Location = New System.Drawing.Point(136, 342)
        Me.txt_Year.Name = "txt_Year"
        Me.txt_Year.Size = New System.Drawing.Size(320, 23)
        Me.txt_Year.TabIndex = 11
        '
        'lbl_Cost
        '
        Me.lbl_Cost.BackColor = System.Drawing.Color.Blue
        Me.lbl_Cost.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Cost.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Cost.ForeColor = System.Drawing.Color.White
        Me.lbl_Cost.Location = New System.Drawing.Point(12, 372)
        Me.lbl_Cost.Name = "lbl_Cost"
        Me.lbl_Cost.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Cost.TabIndex = 125
        Me.lbl_Cost.Text = "本体価格"
        Me.lbl_Cost.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Cost
        '
        Me.txt_Cost.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Cost.Location = New System.Drawing.Point(136, 372)
        Me.txt_Cost.Name = "txt_Cost"
        Me.txt_Cost.Size = New System.Drawing.Size(320, 23)
        Me.txt_Cost.TabIndex = 12
        '
        'lbl_Price
        '
        Me.lbl_Price.BackColor = System.Drawing.Color.Blue
        Me.lbl_Price.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Price.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Price.ForeColor = System.Drawing.Color.White
        Me.lbl_Price.Location = New System.Drawing.Point(12, 402)
        Me.lbl_Price.Name = "lbl_Price"
        Me.lbl_Price.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Price.TabIndex = 127
        Me.lbl_Price.Text = "税込価格"
        Me.lbl_Price.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Price
        '
        Me.txt_Price.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Price.Location = New System.Drawing.Point(136, 402)
        Me.txt_Price.Name = "txt_Price"
        Me.txt_Price.Size = New System.Drawing.Size(320, 23)
        Me.txt_Price.TabIndex = 13
        '
        'lbl_Page
        '
        Me.lbl_Page.BackColor = System.Drawing.Color.Blue
        Me.lbl_Page.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Page.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Page.ForeColor = System.Drawing.Color.White
        Me.lbl_Page.Location = New System.Drawing.Point(12, 432)
        Me.lbl_Page.Name = "lbl_Page"
        Me.lbl_Page.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Page.TabIndex = 129
        Me.lbl_Page.Text = "頁数"
        Me.lbl_Page.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Page
        '
        Me.txt_Page.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Page.Location = New System.Drawing.Point(136, 432)
        Me.txt_Page.Name = "txt_Page"
        Me.txt_Page.Size = New System.Drawing.Size(320, 23)
        Me.txt_Page.TabIndex = 14
        '
        'lbl_Size
        '
        Me.lbl_Size.BackColor = System.Drawing.Color.Blue
        Me.lbl_Size.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Size.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Size.ForeColor = System.Drawing.Color.White
        Me.lbl_Size.Location = New System.Drawing.Point(12, 462)
        Me.lbl_Size.Name = "lbl_Size"
        Me.lbl_Size.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Size.TabIndex = 131
        Me.lbl_Size.Text = "判型"
        Me.lbl_Size.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Size
        '
        Me.txt_Size.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Size.Location = New System.Drawing.Point(136, 462)
        Me.txt_Size.Name = "txt_Size"
        Me.txt_Size.Size = New System.Drawing.Size(320, 23)
        Me.txt_Size.TabIndex = 15
        '
        'lbl_Baitai
        '
        Me.lbl_Baitai.BackColor = System.Drawing.Color.Blue
        Me.lbl_Baitai.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Baitai.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Baitai.ForeColor = System.Drawing.Color.White
        Me.lbl_Baitai.Location = New System.Drawing.Point(480, 12)
        Me.lbl_Baitai.Name = "lbl_Baitai"
        Me.lbl_Baitai.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Baitai.TabIndex = 133
        Me.lbl_Baitai.Text = "媒体種別"
        Me.lbl_Baitai.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cob_Baitai
        '
        Me.cob_Baitai.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cob_Baitai.Location = New System.Drawing.Point(604, 12)
        Me.cob_Baitai.Name = "cob_Baitai"
        Me.cob_Baitai.Size = New System.Drawing.Size(320, 23)
        Me.cob_Baitai.TabIndex = 16
        '
        'lbl_Kigou
        '
        Me.lbl_Kigou.BackColor = System.Drawing.Color.Blue
        Me.lbl_Kigou.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Kigou.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Kigou.ForeColor = System.Drawing.Color.White
        Me.lbl_Kigou.Location = New System.Drawing.Point(480, 42)
        Me.lbl_Kigou.Name = "lbl_Kigou"
        Me.lbl_Kigou.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Kigou.TabIndex = 135
        Me.lbl_Kigou.Text = "別置記号"
        Me.lbl_Kigou.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Kigou
        '
        Me.txt_Kigou.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Kigou.Location = New System.Drawing.Point(604, 42)
        Me.txt_Kigou.Name = "txt_Kigou"
        Me.txt_Kigou.Size = New System.Drawing.Size(320, 23)
        Me.txt_Kigou.TabIndex = 17
        '
        'lbl_Bunrui
        '
        Me.lbl_Bunrui.BackColor = System.Drawing.Color.Blue
        Me.lbl_Bunrui.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Bunrui.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Bunrui.ForeColor = System.Drawing.Color.White
        Me.lbl_Bunrui.Location = New System.Drawing.Point(480, 72)
        Me.lbl_Bunrui.Name = "lbl_Bunrui"
        Me.lbl_Bunrui.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Bunrui.TabIndex = 137
        Me.lbl_Bunrui.Text = "分類記号"
        Me.lbl_Bunrui.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Bunrui
        '
        Me.txt_Bunrui.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Bunrui.Location = New System.Drawing.Point(604, 72)
        Me.txt_Bunrui.Name = "txt_Bunrui"
        Me.txt_Bunrui.Size = New System.Drawing.Size(320, 23)
        Me.txt_Bunrui.TabIndex = 18
        '
        'lbl_Tosyo
        '
        Me.lbl_Tosyo.BackColor = System.Drawing.Color.Blue
        Me.lbl_Tosyo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Tosyo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Tosyo.ForeColor = System.Drawing.Color.White
        Me.lbl_Tosyo.Location = New System.Drawing.Point(480, 102)
        Me.lbl_Tosyo.Name = "lbl_Tosyo"
        Me.lbl_Tosyo.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Tosyo.TabIndex = 139
        Me.lbl_Tosyo.Text = "図書記号"
        Me.lbl_Tosyo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Tosyo
        '
        Me.txt_Tosyo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Tosyo.Location = New System.Drawing.Point(604, 102)
        Me.txt_Tosyo.Name = "txt_Tosyo"
        Me.txt_Tosyo.Size = New System.Drawing.Size(320, 23)
        Me.txt_Tosyo.TabIndex = 19
        '
        'lbl_Kansatu
        '
        Me.lbl_Kansatu.BackColor = System.Drawing.Color.Blue
        Me.lbl_Kansatu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Kansatu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Kansatu.ForeColor = System.Drawing.Color.White
        Me.lbl_Kansatu.Location = New System.Drawing.Point(480, 132)
        Me.lbl_Kansatu.Name = "lbl_Kansatu"
        Me.lbl_Kansatu.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Kansatu.TabIndex = 141
        Me.lbl_Kansatu.Text = "巻冊記号"
        Me.lbl_Kansatu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Kansatu
        '
        Me.txt_Kansatu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Kansatu.Location = New System.Drawing.Point(604, 132)
        Me.txt_Kansatu.Name = "txt_Kansatu"
        Me.txt_Kansatu.Size = New System.Drawing.Size(320, 23)
        Me.txt_Kansatu.TabIndex = 20
        '
        'lbl_Matter
        '
        Me.lbl_Matter.BackColor = System.Drawing.Color.Blue
        Me.lbl_Matter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Matter.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Matter.ForeColor = System.Drawing.Color.White
        Me.lbl_Matter.Location = New System.Drawing.Point(480, 162)
        Me.lbl_Matter.Name = "lbl_Matter"
        Me.lbl_Matter.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Matter.TabIndex = 143
        Me.lbl_Matter.Text = "件名"
        Me.lbl_Matter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Matter
        '
        Me.txt_Matter.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Matter.Location = New System.Drawing.Point(604, 162)
        Me.txt_Matter.Name = "txt_Matter"
        Me.txt_Matter.Size = New System.Drawing.Size(320, 23)
        Me.txt_Matter.TabIndex = 21
        '
        'lbl_Content
        '
        Me.lbl_Content.BackColor = System.Drawing.Color.Blue
        Me.lbl_Content.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Content.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Content.ForeColor = System.Drawing.Color.White
        Me.lbl_Content.Location = New System.Drawing.Point(480, 192)
        Me.lbl_Content.Name = "lbl_Content"
        Me.lbl_Content.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Content.TabIndex = 145
        Me.lbl_Content.Text = "内容"
        Me.lbl_Content.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Content
        '
        Me.txt_Content.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Content.Location = New System.Drawing.Point(604, 192)
        Me.txt_Content.Name = "txt_Content"
        Me.txt_Content.Size = New System.Drawing.Size(320, 23)
        Me.txt_Content.TabIndex = 22
        '
        'lbl_Fuki
        '
        Me.lbl_Fuki.BackColor = System.Drawing.Color.Blue
        Me.lbl_Fuki.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Fuki.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Fuki.ForeColor = System.Drawing.Color.White
        Me.lbl_Fuki.Location = New System.Drawing.Point(480, 222)
        Me.lbl_Fuki.Name = "lbl_Fuki"
        Me.lbl_Fuki.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Fuki.TabIndex = 147
        Me.lbl_Fuki.Text = "付記事項"
        Me.lbl_Fuki.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Fuki
        '
        Me.txt_Fuki.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Fuki.Location = New System.Drawing.Point(604, 222)
        Me.txt_Fuki.Name = "txt_Fuki"
        Me.txt_Fuki.Size = New System.Drawing.Size(320, 23)
        Me.txt_Fuki.TabIndex = 23
        '
        'lbl_cyuki
        '
        Me.lbl_cyuki.BackColor = System.Drawing.Color.Blue
        Me.lbl_cyuki.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_cyuki.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_cyuki.ForeColor = System.Drawing.Color.White
        Me.lbl_cyuki.Location = New System.Drawing.Point(480, 252)
        Me.lbl_cyuki.Name = "lbl_cyuki"
        Me.lbl_cyuki.Size = New System.Drawing.Size(120, 24)
        Me.lbl_cyuki.TabIndex = 149
        Me.lbl_cyuki.Text = "注記"
        Me.lbl_cyuki.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_cyuki
        '
        Me.txt_cyuki.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_cyuki.Location = New System.Drawing.Point(604, 252)
        Me.txt_cyuki.Name = "txt_cyuki"
        Me.txt_cyuki.Size = New System.Drawing.Size(320, 23)
        Me.txt_cyuki.TabIndex = 24
        '
        'lbl_Bikou
        '
        Me.lbl_Bikou.BackColor = System.Drawing.Color.Blue
        Me.lbl_Bikou.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Bikou.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Bikou.ForeColor = System.Drawing.Color.White
        Me.lbl_Bikou.Location = New System.Drawing.Point(480, 282)
        Me.lbl_Bikou.Name = "lbl_Bikou"
        Me.lbl_Bikou.Size = New System.Drawing.Size(120, 24)
        Me.lbl_Bikou.TabIndex = 151
        Me.lbl_Bikou.Text = "備考"
        Me.lbl_Bikou.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Bikou
        '
        Me.txt_Bikou.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_Bikou.Location = New System.Drawing.Point(604, 282)
        Me.txt_Bikou.Name = "txt_Bikou"
        Me.txt_Bikou.Size = New System.Drawing.Size(320, 23)
        Me.txt_Bikou.TabIndex = 25
        '
        'lbl_GaksyMatter
        '
        Me.lbl_GaksyMatter.BackColor = System.Drawing.Color.Blue
        Me.lbl_GaksyMatter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_GaksyMatter.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_GaksyMatter.ForeColor = System.Drawing.Color.White
        Me.lbl_GaksyMatter.Location = New System.Drawing.Point(480, 312)
        Me.lbl_GaksyMatter.Name = "lbl_GaksyMatter"
        Me.lbl_GaksyMatter.Size = New System.Drawing.Size(120, 24)
        Me.lbl_GaksyMatter.TabIndex = 153
        Me.lbl_GaksyMatter.Text = "学習件名"
        Me.lbl_GaksyMatter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_GaksyMatter
        '
        Me.txt_GaksyMatter.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_GaksyMatter.Location = New System.Drawing.Point(604, 312)
        Me.txt_GaksyMatter.Name = "txt_GaksyMatter"
        Me.txt_GaksyMatter.Size = New System.Drawing.Size(280, 23)
        Me.txt_GaksyMatter.TabIndex = 26
        '
        'btn_GaksyMatter
        '
        Me.btn_GaksyMatter.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_GaksyMatter.Location = New System.Drawing.Point(888, 312)
        Me.btn_GaksyMatter.Name = "btn_GaksyMatter"
        Me.btn_GaksyMatter.Size = New System.Drawing.Size(36, 24)
        Me.btn_GaksyMatter.TabIndex = 27
        Me.btn_GaksyMatter.TabStop = False
        Me.btn_GaksyMatter.Text = "…"
        Me.btn_GaksyMatter.UseVisualStyleBackColor = True
        '
        'lbl_RiyoTaisyo
        '
        Me.lbl_RiyoTaisyo.BackColor = System.Drawing.Color.Blue
        Me.lbl_RiyoTaisyo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_RiyoTaisyo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_RiyoTaisyo.ForeColor = System.Drawing.Color.White
        Me.lbl_RiyoTaisyo.Location = New System.Drawing.Point(480, 342)
        Me.lbl_RiyoTaisyo.Name = "lbl_RiyoTaisyo"
        Me.lbl_RiyoTaisyo.Size = New System.Drawing.Size(120, 24)
        Me.lbl_RiyoTaisyo.TabIndex = 156
        Me.lbl_RiyoTaisyo.Text = "利用対象"
        Me.lbl_RiyoTaisyo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_RiyoTaisyo
        '
        Me.txt_RiyoTaisyo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_RiyoTaisyo.Location = New System.Drawing.Point(604, 342)
        Me.txt_RiyoTaisyo.Name = "txt_RiyoTaisyo"
        Me.txt_RiyoTaisyo.Size = New System.Drawing.Size(320, 23)
        Me.txt_RiyoTaisyo.TabIndex = 28
        '
        'lbl_MARC
        '
        Me.lbl_MARC.BackColor = System.Drawing.Color.Blue
        Me.lbl_MARC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_MARC.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_MARC.ForeColor = System.Drawing.Color.White
        Me.lbl_MARC.Location = New System.Drawing.Point(480, 372)
        Me.lbl_MARC.Name = "lbl_MARC"
        Me.lbl_MARC.Size = New System.Drawing.Size(120, 24)
        Me.lbl_MARC.TabIndex = 158
        Me.lbl_MARC.Text = "MARC番号"
        Me.lbl_MARC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_MARC
        '
        Me.txt_MARC.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_MARC.Location = New System.Drawing.Point(604, 372)
        Me.txt_MARC.Name = "txt_MARC"
        Me.txt_MARC.Size = New System.Drawing.Size(320, 23)
        Me.txt_MARC.TabIndex = 29
        '
        'lbl_No
        '
        Me.lbl_No.BackColor = System.Drawing.Color.Blue
        Me.lbl_No.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_No.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_No.ForeColor = System.Drawing.Color.White
        Me.lbl_No.Location = New System.Drawing.Point(12, 20)
        Me.lbl_No.Name = "lbl_No"
        Me.lbl_No.Size = New System.Drawing.Size(100, 24)
        Me.lbl_No.TabIndex = 160
        Me.lbl_No.Text = "ISBN"
        Me.lbl_No.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_No
        '
        Me.txt_No.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_No.Location = New System.Drawing.Point(116, 20)
        Me.txt_No.Name = "txt_No"
        Me.txt_No.Size = New System.Drawing.Size(180, 23)
        Me.txt_No.TabIndex = 30
        '
        'lbl_BookName2
        '
        Me.lbl_BookName2.BackColor = System.Drawing.Color.Blue
        Me.lbl_BookName2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_BookName2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_BookName2.ForeColor = System.Drawing.Color.White
        Me.lbl_BookName2.Location = New System.Drawing.Point(312, 20)
        Me.lbl_BookName2.Name = "lbl_BookName2"
        Me.lbl_BookName2.Size = New System.Drawing.Size(100, 24)
        Me.lbl_BookName2.TabIndex = 162
        Me.lbl_BookName2.Text = "資料名"
        Me.lbl_BookName2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox7
        '
        Me.TextBox7.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox7.Location = New System.Drawing.Point(416, 20)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(180, 23)
        Me.TextBox7.TabIndex = 31
        '
        'lbl_YomiBook
        '
        Me.lbl_YomiBook.BackColor = System.Drawing.Color.Blue
        Me.lbl_YomiBook.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_YomiBook.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_YomiBook.ForeColor = System.Drawing.Color.White
        Me.lbl_YomiBook.Location = New System.Drawing.Point(612, 20)
        Me.lbl_YomiBook.Name = "lbl_YomiBook"
        Me.lbl_YomiBook.Size = New System.Drawing.Size(100, 24)
        Me.lbl_YomiBook.TabIndex = 164
        Me.lbl_YomiBook.Text = "資料名カナ"
        Me.lbl_YomiBook.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_YomiBook
        '
        Me.txt_YomiBook.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_YomiBook.Location = New System.Drawing.Point(716, 20)
        Me.txt_YomiBook.Name = "txt_YomiBook"
        Me.txt_YomiBook.Size = New System.Drawing.Size(180, 23)
        Me.txt_YomiBook.TabIndex = 32
        '
        'lbl_Series2
        '
        Me.lbl_Series2.BackColor = System.Drawing.Color.Blue
        Me.lbl_Series2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Series2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Series2.ForeColor = System.Drawing.Color.White
        Me.lbl_Series2.Location = New System.Drawing.Point(12, 50)
        Me.lbl_Series2.Name = "lbl_Series2"
        Me.lbl_Series2.Size = New System.Drawing.Size(100, 24)
        Me.lbl_Series2.TabIndex = 166
        Me.lbl_Series2.Text = "叢書名"
        Me.lbl_Series2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox8
        '
        Me.TextBox8.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox8.Location = New System.Drawing.Point(116, 50)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(180, 23)
        Me.TextBox8.TabIndex = 33
        '
        'lbl_Author2
        '
        Me.lbl_Author2.BackColor = System.Drawing.Color.Blue
        Me.lbl_Author2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Author2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Author2.ForeColor = System.Drawing.Color.White
        Me.lbl_Author2.Location = New System.Drawing.Point(312, 50)
        Me.lbl_Author2.Name = "lbl_Author2"
        Me.lbl_Author2.Size = New System.Drawing.Size(100, 24)
        Me.lbl_Author2.TabIndex = 168
        Me.lbl_Author2.Text = "著者名"
        Me.lbl_Author2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox9
        '
        Me.TextBox9.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox9.Location = New System.Drawing.Point(416, 50)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(180, 23)
        Me.TextBox9.TabIndex = 34
        '
        'lbl_YomiAuthor
        '
        Me.lbl_YomiAuthor.BackColor = System.Drawing.Color.Blue
        Me.lbl_YomiAuthor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_YomiAuthor.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_YomiAuthor.ForeColor = System.Drawing.Color.White
        Me.lbl_YomiAuthor.Location = New System.Drawing.Point(612, 50)
        Me.lbl_YomiAuthor.Name = "lbl_YomiAuthor"
        Me.lbl_YomiAuthor.Size = New System.Drawing.Size(100, 24)
        Me.lbl_YomiAuthor.TabIndex = 170
        Me.lbl_YomiAuthor.Text = "著者名カナ"
        Me.lbl_YomiAuthor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_YomiAuthor
        '
        Me.txt_YomiAuthor.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_YomiAuthor.Location = New System.Drawing.Point(716, 50)
        Me.txt_YomiAuthor.Name = "txt_YomiAuthor"
        Me.txt_YomiAuthor.Size = New System.Drawing.Size(180, 23)
        Me.txt_YomiAuthor.TabIndex = 35
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 84)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(32, 12)
        Me.Label11.TabIndex = 200
        Me.Label11.Text = "0"
        Me.Label11.Visible = False
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(52, 84)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(32, 12)
        Me.Label12.TabIndex = 201
        Me.Label12.Text = "0"
        Me.Label12.Visible = False
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(92, 84)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(32, 12)
        Me.Label13.TabIndex = 202
        Me.Label13.Text = "0"
        Me.Label13.Visible = False
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(132, 84)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(32, 12)
        Me.Label14.TabIndex = 203
        Me.Label14.Text = "0"
        Me.Label14.Visible = False
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(172, 84)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(32, 12)
        Me.Label15.TabIndex = 204
        Me.Label15.Text = "0"
        Me.Label15.Visible = False
        '
        'btn_Syosi
        '
        Me.btn_Syosi.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Syosi.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_Syosi.Location = New System.Drawing.Point(732, 84)
        Me.btn_Syosi.Name = "btn_Syosi"
        Me.btn_Syosi.Size = New System.Drawing.Size(160, 40)
        Me.btn_Syosi.TabIndex = 36
        Me.btn_Syosi.Text = "書誌検索"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn_Syosi)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txt_YomiAuthor)
        Me.GroupBox1.Controls.Add(Me.lbl_YomiAuthor)
        Me.GroupBox1.Controls.Add(Me.TextBox9)
        Me.GroupBox1.Controls.Add(Me.lbl_Author2)
        Me.GroupBox1.Controls.Add(Me.TextBox8)
        Me.GroupBox1.Controls.Add(Me.lbl_Series2)
        Me.GroupBox1.Controls.Add(Me.txt_YomiBook)
        Me.GroupBox1.Controls.Add(Me.lbl_YomiBook)
        Me.GroupBox1.Controls.Add(Me.TextBox7)
        Me.GroupBox1.Controls.Add(Me.lbl_BookName2)
        Me.GroupBox1.Controls.Add(Me.txt_No)
        Me.GroupBox1.Controls.Add(Me.lbl_No)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 504)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(912, 136)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "書誌検索条件"
        '
        'frm_12_Ukeire
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(936, 652)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txt_MARC)
        Me.Controls.Add(Me.lbl_MARC)
        Me.Controls.Add(Me.txt_RiyoTaisyo)
        Me.Controls.Add(Me.lbl_RiyoTaisyo)
        Me.Controls.Add(Me.btn_GaksyMatter)
        Me.Controls.Add(Me.txt_GaksyMatter)
        Me.Controls.Add(Me.lbl_GaksyMatter)
        Me.Controls.Add(Me.txt_Bikou)
        Me.Controls.Add(Me.lbl_Bikou)
        Me.Controls.Add(Me.txt_cyuki)
        Me.Controls.Add(Me.lbl_cyuki)
        Me.Controls.Add(Me.txt_Fuki)
        Me.Controls.Add(Me.lbl_Fuki)
        Me.Controls.Add(Me.txt_Content)
        Me.Controls.Add(Me.lbl_Content)
        Me.Controls.Add(Me.txt_Matter)
        Me.Controls.Add(Me.lbl_Matter)
        Me.Controls.Add(Me.txt_Kansatu)
        Me.Controls.Add(Me.lbl_Kansatu)
        Me.Controls.Add(Me.txt_Tosyo)
        Me.Controls.Add(Me.lbl_Tosyo)
        Me.Controls.Add(Me.txt_Bunrui)
        Me.Controls.Add(Me.lbl_Bunrui)
        Me.Controls.Add(Me.txt_Kigou)
        Me.Controls.Add(Me.lbl_Kigou)
        Me.Controls.Add(Me.cob_Baitai)
        Me.Controls.Add(Me.lbl_Baitai)
        Me.Controls.Add(Me.txt_Size)
        Me.Controls.Add(Me.lbl_Size)
        Me.Controls.Add(Me.txt_Page)
        Me.Controls.Add(Me.lbl_Page)
        Me.Controls.Add(Me.txt_Price)
        Me.Controls.Add(Me.lbl_Price)
        Me.Controls.Add(Me.txt_Cost)
        Me.Controls.Add(Me.lbl_Cost)
        Me.Controls.Add(Me.txt_Year)
        Me.Controls.Add(Me.lbl_Year)
        Me.Controls.Add(Me.cmb_Publish)
        Me.Controls.Add(Me.lbl_Publish)
        Me.Controls.Add(Me.txt_Series_Y)
        Me.Controls.Add(Me.lbl_Series_Y)
        Me.Controls.Add(Me.txt_Series)
        Me.Controls.Add(Me.lbl_Series)
        Me.Controls.Add(Me.txt_Author_Y)
        Me.Controls.Add(Me.lbl_Author_Y)
        Me.Controls.Add(Me.txt_Author)
        Me.Controls.Add(Me.lbl_Author)
        Me.Controls.Add(Me.txt_Copy_Y)
        Me.Controls.Add(Me.lbl_Copy_Y)
        Me.Controls.Add(Me.txt_Copy)
        Me.Controls.Add(Me.lbl_Copy)
        Me.Controls.Add(Me.txt_BookName_Y)
        Me.Controls.Add(Me.lbl_BookName_Y)
        Me.Controls.Add(Me.txt_BookName)
        Me.Controls.Add(Me.lbl_BookName)
        Me.Controls.Add(Me.txt_ISBN)
        Me.Controls.Add(Me.lbl_ISBN)
        Me.Controls.Add(Me.txt_Code)
        Me.Controls.Add(Me.lbl_Code)
        Me.MaximizeBox = False
        Me.Name = "frm_12_Ukeire"
        Me.Text = "受入"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_Code As System.Windows.Forms.Label
    Friend WithEvents txt_Code As System.Windows.Forms.TextBox
    Friend WithEvents lbl_ISBN As System.Windows.Forms.Label
    Friend WithEvents txt_ISBN As System.Windows.Forms.TextBox
    Friend WithEvents lbl_BookName As System.Windows.Forms.Label
    Friend WithEvents txt_BookName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_BookName_Y As System.Windows.Forms.Label
    Friend WithEvents txt_BookName_Y As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Copy As System.Windows.Forms.Label
    Friend WithEvents txt_Copy As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Copy_Y As System.Windows.Forms.Label
    Friend WithEvents txt_Copy_Y As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Author As System.Windows.Forms.Label
    Friend WithEvents txt_Author As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Author_Y As System.Windows.Forms.Label
    Friend WithEvents txt_Author_Y As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Series As System.Windows.Forms.Label
    Friend WithEvents txt_Series As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Series_Y As System.Windows.Forms.Label
    Friend WithEvents txt_Series_Y As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Publish As System.Windows.Forms.Label
    Friend WithEvents cmb_Publish As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Year As System.Windows.Forms.Label
    Friend WithEvents txt_Year As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Cost As System.Windows.Forms.Label
    Friend WithEvents txt_Cost As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Price As System.Windows.Forms.Label
    Friend WithEvents txt_Price As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Page As System.Windows.Forms.Label
    Friend WithEvents txt_Page As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Size As System.Windows.Forms.Label
    Friend WithEvents txt_Size As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Baitai As System.Windows.Forms.Label
    Friend WithEvents cob_Baitai As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Kigou As System.Windows.Forms.Label
    Friend WithEvents txt_Kigou As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Bunrui As System.Windows.Forms.Label
    Friend WithEvents txt_Bunrui As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Tosyo As System.Windows.Forms.Label
    Friend WithEvents txt_Tosyo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Kansatu As System.Windows.Forms.Label
    Friend WithEvents txt_Kansatu As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Matter As System.Windows.Forms.Label
    Friend WithEvents txt_Matter As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Content As System.Windows.Forms.Label
    Friend WithEvents txt_Content As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Fuki As System.Windows.Forms.Label
    Friend WithEvents txt_Fuki As System.Windows.Forms.TextBox
    Friend WithEvents lbl_cyuki As System.Windows.Forms.Label
    Friend WithEvents txt_cyuki As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Bikou As System.Windows.Forms.Label
    Friend WithEvents txt_Bikou As System.Windows.Forms.TextBox
    Friend WithEvents lbl_GaksyMatter As System.Windows.Forms.Label
    Friend WithEvents txt_GaksyMatter As System.Windows.Forms.TextBox
    Friend WithEvents btn_GaksyMatter As System.Windows.Forms.Button
    Friend WithEvents lbl_RiyoTaisyo As System.Windows.Forms.Label
    Friend WithEvents txt_RiyoTaisyo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_MARC As System.Windows.Forms.Label
    Friend WithEvents txt_MARC As System.Windows.Forms.TextBox
    Friend WithEvents lbl_No As System.Windows.Forms.Label
    Friend WithEvents txt_No As System.Windows.Forms.TextBox
    Friend WithEvents lbl_BookName2 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents lbl_YomiBook As System.Windows.Forms.Label
    Friend WithEvents txt_YomiBook As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Series2 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Author2 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents lbl_YomiAuthor As System.Windows.Forms.Label
    Friend WithEvents txt_YomiAuthor As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btn_Syosi As System.Windows.Forms.Button
End Class
