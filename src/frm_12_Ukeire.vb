Imports System.Data.SqlClient

''' <summary>
''' 受入画面。書誌データ検索（frm_122_Syosi）から選んだ書誌を受け取り、学習件名は Form7 で編集する。
''' </summary>
Public Class frm_12_Ukeire

    '表示中の受入画面（書誌データ検索から書き込む先）
    Public Shared frm_12_Ukeire_Instance As frm_12_Ukeire
    '書誌データの取得元　1:児童書誌データ　2:TRC
    Public chkMarc As Integer

    ''' <summary>
    ''' Each load overwrites the shared reference, so when more than one receiving form is open it
    ''' points at the one loaded last.
    ''' </summary>
    Private Sub frm_12_Ukeire_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frm_12_Ukeire_Instance = Me
    End Sub

    '書誌検索
    Private Sub btn_Syosi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Syosi.Click
        ' A new search form is built on every click, so no state from an earlier search carries
        ' over except what is copied in below.
        Dim frm As New frm_122_Syosi

        '検索条件を渡す
        frm.txt_No.Text = txt_No.Text
        ' TextBox7, TextBox8 and TextBox9 feed the title, series and author boxes of the search
        ' form.
        frm.txt_BookName.Text = TextBox7.Text
        frm.txt_YomiBook.Text = txt_YomiBook.Text
        frm.txt_Series.Text = TextBox8.Text
        frm.txt_Author.Text = TextBox9.Text
        frm.txt_YomiAuthor.Text = txt_YomiAuthor.Text
        frm.txt_Publish.Text = cmb_Publish.Text

        '0:前方一致　1:部分一致
        If Label11.Text = "1" Then frm.RadioButton2.Checked = True Else frm.RadioButton1.Checked = True
        ' As with Label11 above, each label chooses one radio pair: only the exact text "1"
        ' selects partial match, and any other text, empty included, falls back to prefix match.
        If Label12.Text = "1" Then frm.RadioButton4.Checked = True Else frm.RadioButton3.Checked = True
        If Label13.Text = "1" Then frm.RadioButton6.Checked = True Else frm.RadioButton5.Checked = True
        If Label14.Text = "1" Then frm.RadioButton8.Checked = True Else frm.RadioButton7.Checked = True
        If Label15.Text = "1" Then frm.RadioButton10.Checked = True Else frm.RadioButton9.Checked = True

        '図書記号の作り方（新規受入なので「編集」は付けない）
        frm.Label1.Text = GetTosyoKigouKoumoku()

        ' ShowDialog blocks until the search form closes.
        frm.ShowDialog()
    End Sub

    'Ｔ＿基本情報の図書記号項目（資料名1、資料名2、著者名1、著者名2）
    Private Function GetTosyoKigouKoumoku() As String
        Dim Cn As New SqlConnection
        Dim Cm As New SqlCommand
        Dim dr As SqlDataReader = Nothing
        Dim strTK As String = ""

        ' Only the first row returned is read. A Null or empty value, a missing row or an
        ' exception all leave strTK as "". An exception also shows a message box first.
        Try
            Cn.ConnectionString = MC.Str.GetServerConnection()
            Cm.Connection = Cn
            Cm.CommandText = "SELECT 図書記号項目 FROM Ｔ＿基本情報"
            Cn.Open()
            dr = Cm.ExecuteReader()
            If dr.Read() Then
                If Not IsNull(dr("図書記号項目")) Then
                    strTK = dr("図書記号項目")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            If dr IsNot Nothing Then dr.Close()
            Cn.Close()
        End Try

        Return strTK
    End Function

    '学習件名の拡大編集
    Private Sub txt_GaksyMatter_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_GaksyMatter.DoubleClick, btn_GaksyMatter.Click
        Dim data As New List(Of String)
        ' The text is a flat list cut by "``". For example, "A``a``1``B``b``2``" splits into A, a,
        ' 1, B, b, 2 and a final empty piece. An empty box gives one empty piece.
        Dim Gak() As String = Split(txt_GaksyMatter.Text, "``")

        '「件名``カナ``ページ``」の3つずつを1行にする
        For i As Integer = 0 To UBound(Gak) Step 3
            Dim strKen As String = Gak(i)
            ' When the text ends partway through a group, the missing reading or page becomes ""
            ' rather than raising an index error.
            Dim strKana As String = If(i + 1 <= UBound(Gak), Gak(i + 1), "")
            Dim strPage As String = If(i + 2 <= UBound(Gak), Gak(i + 2), "")
            ' Groups whose three parts are all blank are dropped. This removes the lone empty
            ' piece left after a trailing "``" and the single piece from an empty box, so Form7
            ' then gets an empty list.
            If Trim(strKen & strKana & strPage) <> "" Then
                data.Add(strKen & "``" & strKana & "``" & strPage)
            End If
        Next

        Dim frm As New Form7(data)
        frm.Txt_CtlName.Text = "txt_GaksyMatter"
        frm.ShowDialog()

        '閉じるボタンで閉じたときだけ書き戻す
        If frm.DataFromZoomedForm IsNot Nothing Then
            txt_GaksyMatter.Text = frm.DataFromZoomedForm
        End If
    End Sub

End Class
