<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_00_Main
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_00_Main))
        Me.Lbl_12 = New System.Windows.Forms.Label()
        Me.Lbl_13 = New System.Windows.Forms.Label()
        Me.Lbl_14 = New System.Windows.Forms.Label()
        Me.Lbl_15 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lbl_03 = New System.Windows.Forms.Label()
        Me.lbl_07 = New System.Windows.Forms.Label()
        Me.lbl_02 = New System.Windows.Forms.Label()
        Me.Lbl_11 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PictureBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Lbl_12
        '
        Me.Lbl_12.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_12.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_12.Location = New System.Drawing.Point(153, 130)
        Me.Lbl_12.Name = "Lbl_12"
        Me.Lbl_12.Size = New System.Drawing.Size(204, 128)
        Me.Lbl_12.TabIndex = 5
        Me.Lbl_12.Text = "貸出返却"
        Me.Lbl_12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lbl_12.Visible = False
        '
        'Lbl_13
        '
        Me.Lbl_13.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_13.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_13.Location = New System.Drawing.Point(330, 280)
        Me.Lbl_13.Name = "Lbl_13"
        Me.Lbl_13.Size = New System.Drawing.Size(204, 128)
        Me.Lbl_13.TabIndex = 6
        Me.Lbl_13.Text = "傾向分析"
        Me.Lbl_13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lbl_13.Visible = False
        '
        'Lbl_14
        '
        Me.Lbl_14.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_14.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_14.Location = New System.Drawing.Point(470, 111)
        Me.Lbl_14.Name = "Lbl_14"
        Me.Lbl_14.Size = New System.Drawing.Size(204, 128)
        Me.Lbl_14.TabIndex = 7
        Me.Lbl_14.Text = "利用者"
        Me.Lbl_14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lbl_14.Visible = False
        '
        'Lbl_15
        '
        Me.Lbl_15.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_15.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_15.Location = New System.Drawing.Point(683, 229)
        Me.Lbl_15.Name = "Lbl_15"
        Me.Lbl_15.Size = New System.Drawing.Size(204, 128)
        Me.Lbl_15.TabIndex = 8
        Me.Lbl_15.Text = "運用情報"
        Me.Lbl_15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lbl_15.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Controls.Add(Me.lbl_03)
        Me.PictureBox1.Controls.Add(Me.lbl_07)
        Me.PictureBox1.Controls.Add(Me.lbl_02)
        Me.PictureBox1.Controls.Add(Me.Lbl_11)
        Me.PictureBox1.Controls.Add(Me.Lbl_12)
        Me.PictureBox1.Controls.Add(Me.Lbl_13)
        Me.PictureBox1.Controls.Add(Me.Lbl_14)
        Me.PictureBox1.Controls.Add(Me.Lbl_15)
        Me.PictureBox1.Location = New System.Drawing.Point(4, -12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1352, 734)
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'lbl_03
        '
        Me.lbl_03.BackColor = System.Drawing.Color.Transparent
        Me.lbl_03.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_03.ForeColor = System.Drawing.Color.White
        Me.lbl_03.Location = New System.Drawing.Point(890, 220)
        Me.lbl_03.Name = "lbl_03"
        Me.lbl_03.Size = New System.Drawing.Size(36, 24)
        Me.lbl_03.TabIndex = 22
        Me.lbl_03.Text = "2"
        Me.lbl_03.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_07
        '
        Me.lbl_07.BackColor = System.Drawing.Color.Transparent
        Me.lbl_07.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_07.ForeColor = System.Drawing.Color.White
        Me.lbl_07.Location = New System.Drawing.Point(890, 320)
        Me.lbl_07.Name = "lbl_07"
        Me.lbl_07.Size = New System.Drawing.Size(36, 24)
        Me.lbl_07.TabIndex = 15
        Me.lbl_07.Text = "12"
        Me.lbl_07.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_02
        '
        Me.lbl_02.BackColor = System.Drawing.Color.Transparent
        Me.lbl_02.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_02.ForeColor = System.Drawing.Color.White
        Me.lbl_02.Location = New System.Drawing.Point(890, 120)
        Me.lbl_02.Name = "lbl_02"
        Me.lbl_02.Size = New System.Drawing.Size(36, 24)
        Me.lbl_02.TabIndex = 13
        Me.lbl_02.Text = "12"
        Me.lbl_02.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Lbl_11
        '
        Me.Lbl_11.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_11.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Lbl_11.Location = New System.Drawing.Point(83, 326)
        Me.Lbl_11.Name = "Lbl_11"
        Me.Lbl_11.Size = New System.Drawing.Size(204, 128)
        Me.Lbl_11.TabIndex = 21
        Me.Lbl_11.Text = "資料"
        Me.Lbl_11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Lbl_11.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(836, 568)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 56)
        Me.Button1.TabIndex = 13
        Me.Button1.TabStop = False
        Me.Button1.Text = "次　へ"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(76, 73)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(800, 250)
        Me.WebBrowser1.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(138, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(185, 29)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "≪お知らせ≫"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(168, 139)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 24)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "＜LibrariE＞"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(222, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(434, 21)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "○月○日　新着図書を２０００冊追加しました。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(222, 268)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(354, 42)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "契約更新期限は、２０２５年３月です。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "確認をおねがいします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(168, 217)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 24)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "＜JKS＞"
        Me.Label6.Visible = False
        '
        'Timer1
        '
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(162, 167)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(602, 48)
        Me.TextBox1.TabIndex = 107
        '
        'Frm_00_Main
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(1012, 646)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "Frm_00_Main"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "School　PRO　図書　for　Windows　Ver7"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PictureBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Lbl_12 As System.Windows.Forms.Label
    Friend WithEvents Lbl_13 As System.Windows.Forms.Label
    Friend WithEvents Lbl_14 As System.Windows.Forms.Label
    Friend WithEvents Lbl_15 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_02 As System.Windows.Forms.Label
    Friend WithEvents lbl_07 As System.Windows.Forms.Label
    Friend WithEvents Lbl_11 As System.Windows.Forms.Label
    Friend WithEvents lbl_03 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
