<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_KinokuniyaAPI
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LibrariEtxt_PW = New System.Windows.Forms.TextBox()
        Me.LibrariEtxt_ID = New System.Windows.Forms.TextBox()
        Me.btn_Exit = New System.Windows.Forms.Button()
        Me.but_OK = New System.Windows.Forms.Button()
        Me.lb_chkdejit = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.JKStxt＿ID = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lbl_Ni = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LibrariEtxt_PW
        '
        Me.LibrariEtxt_PW.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LibrariEtxt_PW.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.LibrariEtxt_PW.Location = New System.Drawing.Point(210, 78)
        Me.LibrariEtxt_PW.Name = "LibrariEtxt_PW"
        Me.LibrariEtxt_PW.Size = New System.Drawing.Size(199, 23)
        Me.LibrariEtxt_PW.TabIndex = 119
        '
        'LibrariEtxt_ID
        '
        Me.LibrariEtxt_ID.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LibrariEtxt_ID.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.LibrariEtxt_ID.Location = New System.Drawing.Point(210, 38)
        Me.LibrariEtxt_ID.Name = "LibrariEtxt_ID"
        Me.LibrariEtxt_ID.Size = New System.Drawing.Size(199, 23)
        Me.LibrariEtxt_ID.TabIndex = 118
        '
        'btn_Exit
        '
        Me.btn_Exit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btn_Exit.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_Exit.Location = New System.Drawing.Point(518, 390)
        Me.btn_Exit.Name = "btn_Exit"
        Me.btn_Exit.Size = New System.Drawing.Size(76, 48)
        Me.btn_Exit.TabIndex = 117
        Me.btn_Exit.Text = "戻る"
        '
        'but_OK
        '
        Me.but_OK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.but_OK.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.but_OK.Location = New System.Drawing.Point(430, 390)
        Me.but_OK.Name = "but_OK"
        Me.but_OK.Size = New System.Drawing.Size(76, 48)
        Me.but_OK.TabIndex = 116
        Me.but_OK.Text = "登録"
        '
        'lb_chkdejit
        '
        Me.lb_chkdejit.BackColor = System.Drawing.Color.Blue
        Me.lb_chkdejit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lb_chkdejit.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb_chkdejit.ForeColor = System.Drawing.Color.White
        Me.lb_chkdejit.Location = New System.Drawing.Point(25, 38)
        Me.lb_chkdejit.Name = "lb_chkdejit"
        Me.lb_chkdejit.Size = New System.Drawing.Size(176, 26)
        Me.lb_chkdejit.TabIndex = 114
        Me.lb_chkdejit.Text = "LibrariE（API）ID"
        Me.lb_chkdejit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TextBox1.Location = New System.Drawing.Point(210, 232)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(199, 23)
        Me.TextBox1.TabIndex = 123
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox2.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TextBox2.Location = New System.Drawing.Point(210, 192)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(199, 23)
        Me.TextBox2.TabIndex = 122
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Blue
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(25, 232)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 26)
        Me.Label1.TabIndex = 121
        Me.Label1.Text = "サービス1（API）PW"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Blue
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(25, 192)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 26)
        Me.Label2.TabIndex = 120
        Me.Label2.Text = "サービス1（API）ID"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox3.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TextBox3.Location = New System.Drawing.Point(210, 314)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(199, 23)
        Me.TextBox3.TabIndex = 127
        '
        'TextBox4
        '
        Me.TextBox4.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox4.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TextBox4.Location = New System.Drawing.Point(210, 274)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(199, 23)
        Me.TextBox4.TabIndex = 126
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Blue
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(25, 314)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(176, 26)
        Me.Label3.TabIndex = 125
        Me.Label3.Text = "サービス2（API）PW"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Blue
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(25, 274)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(176, 26)
        Me.Label4.TabIndex = 124
        Me.Label4.Text = "サービス2（API）ID"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox5
        '
        Me.TextBox5.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBox5.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.TextBox5.Location = New System.Drawing.Point(210, 156)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(199, 23)
        Me.TextBox5.TabIndex = 131
        '
        'JKStxt＿ID
        '
        Me.JKStxt＿ID.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JKStxt＿ID.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.JKStxt＿ID.Location = New System.Drawing.Point(210, 116)
        Me.JKStxt＿ID.Name = "JKStxt＿ID"
        Me.JKStxt＿ID.Size = New System.Drawing.Size(199, 23)
        Me.JKStxt＿ID.TabIndex = 130
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Blue
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(25, 156)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 26)
        Me.Label5.TabIndex = 129
        Me.Label5.Text = "JKS（API）PW"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Blue
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(25, 116)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(176, 26)
        Me.Label6.TabIndex = 128
        Me.Label6.Text = "JKS（API）ID"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_Ni
        '
        Me.lbl_Ni.BackColor = System.Drawing.Color.Blue
        Me.lbl_Ni.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Ni.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Ni.ForeColor = System.Drawing.Color.White
        Me.lbl_Ni.Location = New System.Drawing.Point(25, 78)
        Me.lbl_Ni.Name = "lbl_Ni"
        Me.lbl_Ni.Size = New System.Drawing.Size(176, 26)
        Me.lbl_Ni.TabIndex = 115
        Me.lbl_Ni.Text = "LibrariE（API）PW"
        Me.lbl_Ni.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Frm_KinokuniyaAPI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 450)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.JKStxt＿ID)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LibrariEtxt_PW)
        Me.Controls.Add(Me.LibrariEtxt_ID)
        Me.Controls.Add(Me.btn_Exit)
        Me.Controls.Add(Me.but_OK)
        Me.Controls.Add(Me.lbl_Ni)
        Me.Controls.Add(Me.lb_chkdejit)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_KinokuniyaAPI"
        Me.Text = "紀伊国屋書店（API）利用設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LibrariEtxt_PW As TextBox
    Friend WithEvents LibrariEtxt_ID As TextBox
    Friend WithEvents btn_Exit As Button
    Friend WithEvents but_OK As Button
    Friend WithEvents lb_chkdejit As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents JKStxt＿ID As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents lbl_Ni As Label
End Class
