<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Etc_UkeireIkkatsu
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
        Me.ChkLB1 = New System.Windows.Forms.CheckedListBox()
        Me.BtnHozon = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnCk = New System.Windows.Forms.Button()
        Me.BtnUnCk = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DgKoumoku = New System.Windows.Forms.DataGridView()
        Me.Koumoku01 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Koumoku02 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Koumoku03 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Koumoku04 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DgKoumoku, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ChkLB1
        '
        Me.ChkLB1.CheckOnClick = True
        Me.ChkLB1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkLB1.FormattingEnabled = True
        Me.ChkLB1.Location = New System.Drawing.Point(341, 11)
        Me.ChkLB1.Name = "ChkLB1"
        Me.ChkLB1.Size = New System.Drawing.Size(184, 25)
        Me.ChkLB1.TabIndex = 0
        Me.ChkLB1.Visible = False
        '
        'BtnHozon
        '
        Me.BtnHozon.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnHozon.Location = New System.Drawing.Point(472, 264)
        Me.BtnHozon.Name = "BtnHozon"
        Me.BtnHozon.Size = New System.Drawing.Size(100, 39)
        Me.BtnHozon.TabIndex = 4
        Me.BtnHozon.TabStop = False
        Me.BtnHozon.Text = "変更"
        Me.BtnHozon.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCancel.Location = New System.Drawing.Point(472, 590)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(100, 39)
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.TabStop = False
        Me.BtnCancel.Text = "キャンセル"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnCk
        '
        Me.BtnCk.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCk.Location = New System.Drawing.Point(472, 103)
        Me.BtnCk.Name = "BtnCk"
        Me.BtnCk.Size = New System.Drawing.Size(100, 39)
        Me.BtnCk.TabIndex = 1
        Me.BtnCk.TabStop = False
        Me.BtnCk.Text = "全てチェック"
        Me.BtnCk.UseVisualStyleBackColor = True
        '
        'BtnUnCk
        '
        Me.BtnUnCk.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnUnCk.Location = New System.Drawing.Point(472, 148)
        Me.BtnUnCk.Name = "BtnUnCk"
        Me.BtnUnCk.Size = New System.Drawing.Size(100, 39)
        Me.BtnUnCk.TabIndex = 2
        Me.BtnUnCk.TabStop = False
        Me.BtnUnCk.Text = "全てはずす"
        Me.BtnUnCk.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(41, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(211, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "表示する項目を選択してください"
        '
        'DgKoumoku
        '
        Me.DgKoumoku.AllowUserToAddRows = False
        Me.DgKoumoku.AllowUserToDeleteRows = False
        Me.DgKoumoku.AllowUserToResizeColumns = False
        Me.DgKoumoku.AllowUserToResizeRows = False
        Me.DgKoumoku.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgKoumoku.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Koumoku01, Me.Koumoku02, Me.Koumoku03, Me.Koumoku04})
        Me.DgKoumoku.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DgKoumoku.Location = New System.Drawing.Point(32, 42)
        Me.DgKoumoku.MultiSelect = False
        Me.DgKoumoku.Name = "DgKoumoku"
        Me.DgKoumoku.RowTemplate.Height = 21
        Me.DgKoumoku.Size = New System.Drawing.Size(408, 587)
        Me.DgKoumoku.TabIndex = 7
        '
        'Koumoku01
        '
        Me.Koumoku01.DataPropertyName = "CK"
        Me.Koumoku01.HeaderText = "CK"
        Me.Koumoku01.Name = "Koumoku01"
        Me.Koumoku01.Width = 50
        '
        'Koumoku02
        '
        Me.Koumoku02.DataPropertyName = "項目名"
        Me.Koumoku02.HeaderText = "項目名"
        Me.Koumoku02.Name = "Koumoku02"
        Me.Koumoku02.ReadOnly = True
        Me.Koumoku02.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Koumoku02.Width = 150
        '
        'Koumoku03
        '
        Me.Koumoku03.DataPropertyName = "幅"
        Me.Koumoku03.HeaderText = "幅"
        Me.Koumoku03.MaxInputLength = 3
        Me.Koumoku03.Name = "Koumoku03"
        Me.Koumoku03.ReadOnly = True
        Me.Koumoku03.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Koumoku03.Width = 70
        '
        'Koumoku04
        '
        Me.Koumoku04.DataPropertyName = "幅変更"
        Me.Koumoku04.HeaderText = "幅変更"
        Me.Koumoku04.MaxInputLength = 3
        Me.Koumoku04.Name = "Koumoku04"
        Me.Koumoku04.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Koumoku04.Width = 70
        '
        'Frm_Etc_UkeireIkkatsu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 661)
        Me.Controls.Add(Me.DgKoumoku)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnUnCk)
        Me.Controls.Add(Me.BtnCk)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnHozon)
        Me.Controls.Add(Me.ChkLB1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Frm_Etc_UkeireIkkatsu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Frm_Etc_UkeireIkkatsu"
        CType(Me.DgKoumoku, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ChkLB1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents BtnHozon As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnCk As System.Windows.Forms.Button
    Friend WithEvents BtnUnCk As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DgKoumoku As System.Windows.Forms.DataGridView
    Friend WithEvents Koumoku01 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Koumoku02 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Koumoku03 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Koumoku04 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
