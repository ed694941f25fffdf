Imports System.Configuration

''' <summary>
''' 共通関数と設定値（設定は App.config から読む）
''' </summary>
Public Module mdlComm

    '消費税率（％）
    Public S_Zei As String = ConfigurationManager.AppSettings("S_Zei")
    'チェックデジット設定（ウェイト表番号・モジュラス・フラグ、全て0はチェックデジットなし）
    Public Weight1 As Integer = CInt(Val(ConfigurationManager.AppSettings("Weight1")))
    ''' <summary>
    ''' Val turns non-numeric text into 0, so a setting that cannot be read as a number counts as 0.
    ''' </summary>
    Public Modulus1 As Integer = CInt(Val(ConfigurationManager.AppSettings("Modulus1")))
    Public Flg1 As Integer = CInt(Val(ConfigurationManager.AppSettings("Flg1")))

    'Nothing、DBNull、空文字はTrue
    Public Function IsNull(ByVal objValue As Object) As Boolean
        ' A string of spaces is not treated as empty. Any other object is compared after CStr.
        If objValue Is Nothing OrElse objValue Is DBNull.Value Then
            Return True
        End If
        Return CStr(objValue) = ""
    End Function

    'Shift_JISのバイト数
    Public Function LenByte(ByVal strValue As String) As Integer
        ' Callers compare this count with Len to spot full-width text: each half-width character
        ' counts 1 byte and each full-width character counts 2.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strValue)
    End Function

    ''' <summary>
    ''' チェックデジット：本体の各桁を右詰めで12個のウェイトに掛けて合計し、モジュラスで割った余りを求める。
    ''' フラグ0は（モジュラス－余り）Mod モジュラス、それ以外は余りそのもの。1桁（0～9）を返す。
    ''' </summary>
    Public Function getCheckDigit(ByVal lngBody As Long, ByVal lngWeight() As Long, ByVal intModulus As Integer, ByVal intFlg As Integer) As Integer
        Dim strBody As String = CStr(lngBody)
        Dim lngSum As Long = 0
        Dim intPos As Integer

        For i As Integer = 0 To strBody.Length - 1
            ' Digits are right-aligned to the end of the weight table. With 12 weights, the body
            ' 123 uses weights 9, 10 and 11. Leading digits beyond the table give a negative
            ' position and are skipped.
            intPos = lngWeight.Length - strBody.Length + i
            If intPos >= 0 Then
                lngSum += CLng(Mid(strBody, i + 1, 1)) * lngWeight(intPos)
            End If
        Next

        Dim lngRem As Long = lngSum Mod intModulus
        If intFlg = 0 Then
            ' Example: a sum of 25 with modulus 11 leaves 3, giving (11 − 3) Mod 11 = 8. A
            ' remainder of 0 gives 0. The final Mod 10 turns a result of 10 into 0.
            Return CInt(((intModulus - lngRem) Mod intModulus) Mod 10)
        End If
        Return CInt(lngRem Mod 10)
    End Function

End Module
