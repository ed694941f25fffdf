Imports System.Configuration

Namespace MC

    ''' <summary>
    ''' 接続文字列とデータベース名（App.config から読む）
    ''' </summary>
    Public Module Str

        'SQL Server（学校図書データベース）
        Public Function GetServerConnection() As String
            ' A missing ServerConnection entry makes the indexer return Nothing, so reading
            ' ConnectionString throws.
            Return ConfigurationManager.ConnectionStrings("ServerConnection").ConnectionString
        End Function

        'データベース名
        Public Function GetDBname() As String
            ' Returns Nothing when the DBName key is absent.
            Return ConfigurationManager.AppSettings("DBName")
        End Function

        'DORNENIA書誌データ
        Public Function BookDataConnection() As String
            Return ConfigurationManager.ConnectionStrings("BookDataConnection").ConnectionString
        End Function

        Public Function BookDataConnection2() As String
            Return ConfigurationManager.ConnectionStrings("BookDataConnection2").ConnectionString
        End Function

        ''' <summary>
        ''' WHERE句の列名の後に続く比較を返す。* ? % を含めば LIKE（* → %、? → _）、含まなければ =。
        ''' </summary>
        Public Function ConvWhereCondition(ByVal strValue As String, ByVal objOption1 As Object, ByVal objOption2 As Object) As String
            ' Single quotes are doubled so the value can sit inside a quoted SQL literal.
            Dim strWk As String = Replace(strValue, "'", "''")

            ' For example, "abc*" gives " LIKE 'abc%'", "a?c" gives " LIKE 'a_c'", and "abc" gives
            ' " = 'abc'". A % already in the value stays a wildcard.
            If InStr(strWk, "*") > 0 Or InStr(strWk, "?") > 0 Or InStr(strWk, "%") > 0 Then
                strWk = Replace(Replace(strWk, "*", "%"), "?", "_")
                Return " LIKE '" & strWk & "'"
            End If
            Return " = '" & strWk & "'"
        End Function

    End Module

End Namespace
