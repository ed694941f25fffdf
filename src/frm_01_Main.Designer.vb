<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_01_Main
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
        Me.TC_Main = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.btn_Ukeire = New System.Windows.Forms.Button()
        Me.btn_UkeireIkkatsu = New System.Windows.Forms.Button()
        Me.btn_KinokuniyaAPI = New System.Windows.Forms.Button()
        Me.btn_Version = New System.Windows.Forms.Button()
        Me.TC_Main.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'TC_Main
        Me.TC_Main.Controls.Add(Me.TabPage1)
        Me.TC_Main.Controls.Add(Me.TabPage2)
        Me.TC_Main.Controls.Add(Me.TabPage3)
        Me.TC_Main.Controls.Add(Me.TabPage4)
        Me.TC_Main.Controls.Add(Me.TabPage5)
        Me.TC_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TC_Main.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TC_Main.Location = New System.Drawing.Point(0, 0)
        Me.TC_Main.Name = "TC_Main"
        Me.TC_Main.SelectedIndex = 0
        Me.TC_Main.Size = New System.Drawing.Size(800, 500)
        Me.TC_Main.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btn_Ukeire)
        Me.TabPage1.Controls.Add(Me.btn_UkeireIkkatsu)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(792, 467)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "資料"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(792, 467)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "貸出返却"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(792, 467)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "傾向分析"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 29)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(792, 467)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "利用者"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.btn_KinokuniyaAPI)
        Me.TabPage5.Controls.Add(Me.btn_Version)
        Me.TabPage5.Location = New System.Drawing.Point(4, 29)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(792, 467)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "運用情報"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'btn_Ukeire
        '
        Me.btn_Ukeire.Location = New System.Drawing.Point(30, 30)
        Me.btn_Ukeire.Name = "btn_Ukeire"
        Me.btn_Ukeire.Size = New System.Drawing.Size(180, 80)
        Me.btn_Ukeire.TabIndex = 0
        Me.btn_Ukeire.Text = "受　入"
        Me.btn_Ukeire.UseVisualStyleBackColor = True
        '
        'btn_UkeireIkkatsu
        '
        Me.btn_UkeireIkkatsu.Location = New System.Drawing.Point(230, 30)
        Me.btn_UkeireIkkatsu.Name = "btn_UkeireIkkatsu"
        Me.btn_UkeireIkkatsu.Size = New System.Drawing.Size(180, 80)
        Me.btn_UkeireIkkatsu.TabIndex = 1
        Me.btn_UkeireIkkatsu.Text = "受入一括項目"
        Me.btn_UkeireIkkatsu.UseVisualStyleBackColor = True
        '
        'btn_KinokuniyaAPI
        '
        Me.btn_KinokuniyaAPI.Location = New System.Drawing.Point(30, 30)
        Me.btn_KinokuniyaAPI.Name = "btn_KinokuniyaAPI"
        Me.btn_KinokuniyaAPI.Size = New System.Drawing.Size(180, 80)
        Me.btn_KinokuniyaAPI.TabIndex = 0
        Me.btn_KinokuniyaAPI.Text = "紀伊国屋書店（API）利用設定"
        Me.btn_KinokuniyaAPI.UseVisualStyleBackColor = True
        '
        'btn_Version
        '
        Me.btn_Version.Location = New System.Drawing.Point(230, 30)
        Me.btn_Version.Name = "btn_Version"
        Me.btn_Version.Size = New System.Drawing.Size(180, 80)
        Me.btn_Version.TabIndex = 1
        Me.btn_Version.Text = "バージョン情報"
        Me.btn_Version.UseVisualStyleBackColor = True
        '
        'frm_01_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.TC_Main)
        Me.Name = "frm_01_Main"
        Me.Text = "メインメニュー"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TC_Main.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TC_Main As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents btn_Ukeire As System.Windows.Forms.Button
    Friend WithEvents btn_UkeireIkkatsu As System.Windows.Forms.Button
    Friend WithEvents btn_KinokuniyaAPI As System.Windows.Forms.Button
    Friend WithEvents btn_Version As System.Windows.Forms.Button
End Class
