' Copies the bibliographic record selected in Grid_Date from tblDate into the shared
' frm_12_Ukeire_Instance entry form, then closes this form. The single click handler may first ask
' whether to overwrite existing data; on refusal it sets chkMarc and closes early without copying.
' Otherwise it maps columns 0 to 26 of the current row onto the entry form's controls, reshaping
' ISBN, year, price, classification and media type along the way. It then copies this form's
' search texts and radio choices, stores the MARC source in chkMarc and, when the row supplied a
' registration code, may append a check digit from getCheckDigit according to Weight1, Modulus1
' and Flg1.
Imports System.Data.OleDb
Imports QsJbaLibCs.clsUtil
Imports QsJbaLibCs.DateUtil
Imports System.Environment
Imports System.Text.RegularExpressions
Partial Public Class frm_122_Syosi
    Inherits Form

    'UKEIREへコピー
    Private Sub btn_copy_Click(sender As Object, e As EventArgs) Handles btn_copy.Click
        Dim frm_12 As New frm_12_Ukeire
        ' Builds a labelled, multi-line text of the current row. A non-null value gets six
        ' trailing spaces before its line break, a DBNull value gives only the label, and the last
        ' line (判型, column 14) has no line break at all.
        Dim Str As String = ""
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(1) IsNot DBNull.Value Then
            Str += "書名 : " & Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(1) + "      " + NewLine
        Else
            Str += "書名 : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(2) IsNot DBNull.Value Then
            Str += "書名かな : " & Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(2) + "      " + NewLine
        Else
            Str += "書名かな : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(3) IsNot DBNull.Value Then
            Str += "著者名 : " & Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(3) + "      " + NewLine
        Else
            Str += "著者名 : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(4) IsNot DBNull.Value Then
            Str += "著者名かな : " & Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(4) + "      " + NewLine
        Else
            Str += "著者名かな : " + NewLine
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(8) IsNot DBNull.Value Then
            Str += "叢書名 : " & Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(8) + "      " + NewLine
        Else
            Str += "叢書名 : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(17) IsNot DBNull.Value Then
            Str += "叢書名かな : " & Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(17) + "      " + NewLine
        Else
            Str += "叢書名かな : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(5) IsNot DBNull.Value Then
            Str += "出版社 : " & Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(5) + "      " + NewLine
        Else
            Str += "出版社 : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(6) IsNot DBNull.Value Then
            Str += "出版年 : " & tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(6) & "      " & NewLine
        Else
            Str += "出版年 : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(7) IsNot DBNull.Value Then
            Str += "価格 : " & tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(7) & "      " & NewLine
        Else
            Str += "価格 : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(9) IsNot DBNull.Value Then
            Str += "頁数 : " & tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(9) & "      " & NewLine
        Else
            Str += "頁数 : " + NewLine
        End If
        If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(14) IsNot DBNull.Value Then
            Str += "判型 : " & tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(14)
        Else
            Str += "判型 : "
        End If
        ' Overwrite confirmation for the two TRC sources: the question is only asked when the row
        ' carries a code in column 18, txt_Code passes the IsNull test as not empty, Label1
        ' mentions 編集, and txt_Code equals that row code.
        If rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            If tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(18) IsNot DBNull.Value Then

                If IsNull(Me.txt_Code.Text) Then
                Else
                    ' InStr returns a 1-based position, or 0 when not found. And-ing it with the
                    ' Boolean comparison (True is -1 in VB) keeps the position nonzero only when
                    ' the codes match, so the If works as a logical test: position 3 And -1 gives
                    ' 3, position 3 And 0 gives 0.
                    If InStr(Me.Label1.Text, "編集") And Me.txt_Code.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(18) Then
                        If MessageBox.Show("既存データに上書きしますか？", _
                                           "確認", _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question) = DialogResult.No Then
                            frm_12_Ukeire.frm_12_Ukeire_Instance.chkMarc = 2
                            Me.Close()
                            Exit Sub
                        End If
                    Else
                    End If
                End If
            Else
            End If

        ElseIf rad_Syosi.Checked = True Then
            If InStr(Me.Label1.Text, "編集") Then
                If MessageBox.Show("既存データに上書きしますか？", _
                                   "確認", _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Question) = DialogResult.No Then
                    frm_12_Ukeire.frm_12_Ukeire_Instance.chkMarc = 1
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If

        Me.Cursor = Cursors.WaitCursor

        Dim lngBody As Long
        Dim i_Hantei As Integer
        i_Hantei = 0
        ' A DBNull or empty ISBN leaves the entry form's txt_ISBN with whatever it already held,
        ' unlike most fields below, which are cleared.
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(0) IsNot DBNull.Value AndAlso Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(0) <> "" Then
            Dim temp As String
            temp = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(0)
            temp = Replace(temp, "-", "")
            ' Hyphens are removed first, and the nine-digit body is then cut out by length.
            ' "4-12-345678-9" becomes the 10 digits "4123456789", of which the first nine,
            ' "412345678", are kept. "9784123456789" (13 digits) keeps the nine characters after
            ' the 3-digit prefix, also "412345678".
            Select Case temp.Length
                Case 9
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_ISBN.Text = ""
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_ISBN.Text = ISBN_13(temp)
                Case 10
                    temp = temp.Substring(0, 9)
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_ISBN.Text = ""
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_ISBN.Text = ISBN_13(temp)
                Case 13
                    temp = temp.Substring(3, 9)
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_ISBN.Text = ""
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_ISBN.Text = ISBN_13(temp)
                Case Else
                    ' Any other length, such as 12 digits or text with extra characters, is copied
                    ' unchanged, including its original hyphens, and ISBN_13 is not called.
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_ISBN.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(0)
            End Select
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(1) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_BookName.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(1)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_BookName.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(2) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_BookName_Y.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(2)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_BookName_Y.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(3) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Author.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(3)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Author.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(4) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Author_Y.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(4)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Author_Y.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(5) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.cmb_Publish.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(5)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.cmb_Publish.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(6) IsNot DBNull.Value Then
            ' A year of 0 is shown as blank rather than as "0".
            If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(6) = 0 Then
                frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Year.Text = ""
            Else
                frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Year.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(6)
            End If
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Year.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(7) IsNot DBNull.Value Then
            Dim cost As String

            ' StrConv with Narrow turns full-width characters into half-width, and the regex then
            ' keeps only digits and dots. For example, "１，２００円" becomes "1,200円" and then "1200".
            cost = StrConv(Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(7), VbStrConv.Narrow)
            cost = Regex.Replace(cost, "[^0-9.]", "")

            ' When nothing numeric remains, or column 7 is DBNull, txt_Cost is cleared but
            ' txt_Price keeps its earlier value.
            If cost = "" Then
                frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Cost.Text = ""
            Else
                ' CInt rounds to the nearest integer, with ties going to the even number, so
                ' "1200.5" is shown as 1200. The tax line below still uses the unrounded text.
                frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Cost.Text = CInt(cost)

                '本体価格　×　消費税率　UKEIRE画面に表示
                If Len(frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Cost.Text) > 0 Then
                    If Len(S_Zei) > 0 Then
                        ' The tax-inclusive price is the cost times (1 + S_Zei/100), truncated by
                        ' Int. With a cost of 1234 and S_Zei of 10, this gives 1357.4, shown as
                        ' 1357. When S_Zei is empty, the price is cleared.
                        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Price.Text = CInt(Int(cost * (1 + S_Zei / 100)))
                    Else
                        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Price.Text = ""
                    End If
                End If
            End If
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Cost.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(8) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Series.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(8)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Series.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(9) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Page.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(9)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Page.Text = ""
        End If
        ' Column 11 value "E" sets the media type to 絵本 and "P" sets it to 紙芝居, leaving txt_Kigou
        ' as it was. Any other value clears the media type and goes into txt_Kigou, and DBNull
        ' clears both.
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(11) IsNot DBNull.Value Then
            If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(11) = "E" Or Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(11) = "P" Then
                Select Case Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(11)
                    Case "E"
                        frm_12_Ukeire.frm_12_Ukeire_Instance.cob_Baitai.Text = "絵本"
                    Case "P"
                        frm_12_Ukeire.frm_12_Ukeire_Instance.cob_Baitai.Text = "紙芝居"
                End Select
            Else
                frm_12_Ukeire.frm_12_Ukeire_Instance.cob_Baitai.Text = ""
                frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Kigou.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(11)
            End If
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.cob_Baitai.Text = ""
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Kigou.Text = ""
        End If

        '日本十進分類法
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(10) IsNot DBNull.Value Then
            ' Column 10 is read after column 11, so an "E" or "P" here overwrites the media type
            ' chosen above. A DBNull in column 10 leaves txt_Bunrui with its earlier value.
            If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(10) = "E" Or Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(10) = "P" Then
                Select Case Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(10)
                    Case "E"
                        frm_12_Ukeire.frm_12_Ukeire_Instance.cob_Baitai.Text = "絵本"
                    Case "P"
                        frm_12_Ukeire.frm_12_Ukeire_Instance.cob_Baitai.Text = "紙芝居"
                End Select
            Else
                ' A numeric classification of 0 is shown as blank, and a non-numeric value other
                ' than E or P is discarded rather than copied.
                If IsNumeric(Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(10)) Then
                    If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(10) = 0 Then
                        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Bunrui.Text = ""
                    Else
                        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Bunrui.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(10)
                    End If
                Else
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Bunrui.Text = ""
                End If
            End If
        Else
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(12) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Matter.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(12)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Matter.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(13) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Content.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(13)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Content.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(14) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Size.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(14)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Size.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(15) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Kansatu.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(15)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Kansatu.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(16) IsNot DBNull.Value Then
            ' Only the first 125 characters of column 16 are copied; Strings.Left returns shorter
            ' text whole.
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Fuki.Text = Strings.Left(Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(16), 125)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Fuki.Text = ""
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(17) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Series_Y.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(17)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Series_Y.Text = ""
        End If

        'MARC情報
        FLG_TOUROKU.Text = 0

        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(18) IsNot DBNull.Value Then
            If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(18) <> 0 Then
                frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(18)
                FLG_TOUROKU.Text = 1
            End If
        End If
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(19) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_MARC.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(19)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_MARC.Text = ""
        End If

        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(20) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Tosyo.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(20)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Tosyo.Text = ""
        End If

        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(21) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_cyuki.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(21)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_cyuki.Text = ""
        End If

        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(22) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Bikou.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(22)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Bikou.Text = ""
        End If

        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(23) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Copy.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(23)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Copy.Text = ""
        End If

        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(24) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Copy_Y.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(24)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Copy_Y.Text = ""
        End If

        ' When the row has no value in column 20, txt_Tosyo is derived from the reading columns
        ' instead. Label1 decides the source: 資料名 uses the title reading in column 2, 著者名 the
        ' author reading in column 4, and 資料名 is checked first.
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(20) Is DBNull.Value Then
            Dim s As String = ""
            If InStr(Label1.Text, "資料名") Then
                If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(2) IsNot DBNull.Value Then
                    s = Me.tblDate.Rows(Me.Grid_Date.CurrentCell.RowNumber).Item(2)
                End If
                If s <> "" Then

                    ' InStr converts the number 1 to the text "1". When Label1 contains "1", one
                    ' character is taken; otherwise, when it contains "2", two are taken. For a
                    ' reading of "やまだ", this gives "や" or "やま". If Label1 contains neither digit,
                    ' txt_Tosyo stays empty.
                    If InStr(Label1.Text, 1) Then
                        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Tosyo.Text = s.Substring(0, 1)
                    ElseIf InStr(Label1.Text, 2) Then
                        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Tosyo.Text = Strings.Left(s, 2)
                    End If

                End If
            ElseIf InStr(Label1.Text, "著者名") Then
                If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(4) IsNot DBNull.Value Then
                    s = Me.tblDate.Rows(Me.Grid_Date.CurrentCell.RowNumber).Item(4)
                End If
                If s <> "" Then

                    If InStr(Label1.Text, 1) Then
                        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Tosyo.Text = s.Substring(0, 1)
                    ElseIf InStr(Label1.Text, 2) Then
                        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Tosyo.Text = Strings.Left(s, 2)
                    End If

                End If

            End If
        End If

        '学校名のデータをコピー
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(25) IsNot DBNull.Value Then
            ' School-name data in column 25 is copied as is, and DBNull clears the field.
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_GaksyMatter.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(25)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_GaksyMatter.Text = ""
        End If

        '利用対象のデータをコピー
        If Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(26) IsNot DBNull.Value Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_RiyoTaisyo.Text = Me.tblDate.Rows(Me.Grid_Date.CurrentRowIndex).Item(26)
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_RiyoTaisyo.Text = ""
        End If

        'NoのデータをUKEIRE画面のNoにコピー
        If txt_No.TextLength <> 0 Then
            ' From here the search conditions typed on this form are copied over, so the entry
            ' form holds the same No., titles, series, authors and readings used for the search.
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_No.Text = txt_No.Text
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_No.Text = ""
        End If

        ' Each radio pair is stored as "0" or "1" in a label on the entry form. If neither button
        ' of a pair is checked, that label keeps its earlier value.
        If Me.RadioButton1.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label11.Text = "0"
        ElseIf Me.RadioButton2.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label11.Text = "1"
        End If
        If Me.txt_BookName.TextLength <> 0 Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox7.Text = Me.txt_BookName.Text
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox7.Text = ""
        End If
        If Me.RadioButton3.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label12.Text = "0"
        ElseIf Me.RadioButton4.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label12.Text = "1"
        End If
        If Me.txt_YomiBook.TextLength <> 0 Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_YomiBook.Text = Me.txt_YomiBook.Text
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_YomiBook.Text = ""
        End If
        If Me.RadioButton5.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label13.Text = "0"
        ElseIf Me.RadioButton6.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label13.Text = "1"
        End If
        If Me.txt_Series.TextLength <> 0 Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox8.Text = Me.txt_Series.Text
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox8.Text = ""
        End If
        If Me.RadioButton7.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label14.Text = "0"
        ElseIf Me.RadioButton8.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label14.Text = "1"
        End If
        If Me.txt_Author.TextLength <> 0 Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox9.Text = Me.txt_Author.Text
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.TextBox9.Text = ""
        End If
        If Me.RadioButton9.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label15.Text = "0"
        ElseIf Me.RadioButton10.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.Label15.Text = "1"
        End If
        If Me.txt_YomiAuthor.TextLength <> 0 Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_YomiAuthor.Text = Me.txt_YomiAuthor.Text
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_YomiAuthor.Text = ""
        End If

        ' Stores the MARC source used for this copy: 2 for either TRC option, 1 for 書誌. If none of
        ' these radios is checked, chkMarc is left unchanged.
        If rad_TRC.Checked = True Or rad_TRCUTF8.Checked Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.chkMarc = 2
        ElseIf rad_Syosi.Checked = True Then
            frm_12_Ukeire.frm_12_Ukeire_Instance.chkMarc = 1
        End If
        lngBody = 0
        If CDbl(FLG_TOUROKU.Text) = 1 Then
            lngBody = frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Text
            ' When Weight1, Modulus1 and Flg1 are all 0, no check digit is added and the code
            ' stays editable.
            If Weight1 = 0 And Modulus1 = 0 And Flg1 = 0 Then
                frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Enabled = True
            Else

                ' The length is taken from the text, not from lngBody, so leading zeros count
                ' towards the 9-digit limit. A 10-digit or longer code is registered without a
                ' check digit.
                If Len(frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Text) > 9 Then
                    Call MsgBox("登録番号が10桁なので、チェックデジットを設定できません。チェックデジットなしで登録します。", MsgBoxStyle.Critical, "CD設定エラー")
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Enabled = True
                Else

                    If Weight1 = 1 Then
                        i_Hantei = getCheckDigit(lngBody, ColWeight, Modulus1, Flg1)
                    ElseIf Weight1 = 2 Then
                        i_Hantei = getCheckDigit(lngBody, ColWeight2, Modulus1, Flg1)
                    ElseIf Weight1 = 3 Then
                        i_Hantei = getCheckDigit(lngBody, ColWeight3, Modulus1, Flg1)
                    End If

                    ' Only the first character of the getCheckDigit result is appended, so a
                    ' two-digit result such as 10 adds just "1". The body comes from the Long in
                    ' lngBody, so leading zeros are dropped: a code of "001234" with digit 5 becomes
                    ' "12345".
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Text = lngBody & CLng(Mid(i_Hantei, 1, 1))
                    ' The field is disabled once the digit has been appended, so the combined code
                    ' cannot be edited by hand. Every other path leaves it enabled.
                    frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Enabled = False
                End If
            End If
        Else
            frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Enabled = True
        End If
        Me.Cursor = Cursors.Arrow
        ' Focus moves to the entry form's code field before this form closes, so typing continues
        ' there.
        frm_12_Ukeire.frm_12_Ukeire_Instance.txt_Code.Focus()
        Me.Close()
    End Sub

End Class
