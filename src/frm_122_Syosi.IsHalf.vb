' Checks whether a string holds only half-width characters by measuring each character's Shift_JIS
' byte size.
Imports System.Text
Imports VBReport7.Report
Imports VBReport7.XlsReport
Imports Newtonsoft.Json
Imports QsJbaLibCs
Imports VBReport7.CSV
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports prjSchoolPRO7.AccessClass
Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

    Private Function IsHalf(Value As String) As Boolean
        Dim i As Long
        Dim Buff As Integer
        Dim Enc As Encoding = Encoding.GetEncoding("Shift_Jis")
        '何もなければ終了
        If Len(Value) = 0 Then
            ' Empty input returns the Boolean default, False.
            Exit Function
        End If
        '半角なら
        For i = 1 To Len(Value)
            'シフトJISの文字列サイズを取得
            Buff = Enc.GetByteCount(Mid(Value, CInt(i), 1))
            ' The first two-byte character, such as full-width kana, makes the result False.
            If Buff = 2 Then
                IsHalf = False
                Exit Function
            End If
        Next i
        ' Reached only when no character took two bytes.
        IsHalf = True
    End Function

End Class
