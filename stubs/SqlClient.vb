'*******************************************************************************
' 代替部品：SQL Server（System.Data.SqlClient の SqlConnection・SqlCommand・SqlDataReader）
'
' この機械には SQL Server が無いので、文を SQLite（Mono.Data.Sqlite）に渡す。
'   ・接続文字列の Initial Catalog（または Database）がデータベース名。
'     そのファイルは <Application.StartupPath>/SqlData/<名前>.db で、初めて開くときに
'     <Application.StartupPath>/Database/<名前>.sql から作る。
'   ・USE [名前]; でデータベースを切り替える。
'   ・BACKUP DATABASE [名前] TO DISK = N'<パス>' WITH … INIT|NOINIT … で、データベースの中身を
'     <パス> に SQL のテキスト（見出し・CREATE 文・INSERT 文）で書く（INIT は上書き、NOINIT は追記）。
'     ドライブ文字のパス（C:\…）はサーバーのドライブ、つまり SqlData/C/… とする。
'     フォルダが無い・書けないときはサーバーと同じく例外になる。
'   ・パラメータは名前（@名前）で渡す。
'*******************************************************************************
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports prjSchoolPRO7.StandIn

Namespace Global.System.Data.SqlClient

    ''' <summary>
    ''' SQL Server への接続（の代わり）
    ''' </summary>
    Public Class SqlConnection
        Inherits StandInConnection

        Protected Overrides Function OpenDatabase() As SqliteConnection
            Dim strName As String = ConnectionValue("Initial Catalog", "Database")
            If strName = "" Then
                ' A connection string without Initial Catalog or Database throws here, unlike
                ' SqlClient, which then connects to the login's default database.
                Throw New InvalidOperationException("接続文字列にデータベース名（Initial Catalog）がありません。")
            End If
            Return OpenSqlDatabase(strName)
        End Function

        'USE：開いたまま別のデータベースに切り替える
        Friend Sub UseDatabase(ByVal strName As String)
            SwitchTo(OpenSqlDatabase(strName))
        End Sub

        '名前のデータベースを開く（SqlData/<名前>.db、作成元は Database/<名前>.sql）
        Friend Shared Function OpenSqlDatabase(ByVal strName As String) As SqliteConnection
            Directory.CreateDirectory(DataFolder())
            Return OpenDatabaseFile(ResolvePath(Path.Combine(DataFolder(), strName & ".db")),
                                    ResolvePath(Path.Combine(Application.StartupPath, "Database", strName & ".sql")),
                                    "データベース """ & strName & """ を開けません。")
        End Function

    End Class

    ''' <summary>
    ''' SQL Server へのコマンド（の代わり）
    ''' </summary>
    Public Class SqlCommand
        Inherits StandInCommand

        Private Shared ReadOnly rxUse As New Regex("^\s*USE\s+(\[(?:[^\]]|\]\])*\]|\S+)\s*$",
                                                   RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly rxBackup As New Regex("^\s*BACKUP\s+DATABASE\s+(\[(?:[^\]]|\]\])*\]|\S+)\s+TO\s+DISK\s*=\s*N?'((?:[^']|'')*)'(.*)$",
                                                      RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly rxName As New Regex("\bNAME\s*=\s*N?'((?:[^']|'')*)'", RegexOptions.IgnoreCase)

        Public Property Connection() As SqlConnection

        Protected Overrides Function CurrentConnection() As StandInConnection
            Return Connection
        End Function

        Public Function ExecuteReader() As SqlDataReader
            Return New SqlDataReader(ReaderCommand(), Connection)
        End Function

        'パラメータは名前で（@ が無ければ付ける）
        Protected Overrides Sub BindParameters(ByVal cm As SqliteCommand)
            For Each prm As StandInParameter In Parameters.Items
                Dim strName As String = prm.ParameterName
                If Not strName.StartsWith("@") Then strName = "@" & strName
                cm.Parameters.AddWithValue(strName, If(prm.Value, DBNull.Value))
            Next
        End Sub

        'USE と BACKUP はここで実行し、残りの文を SQLite に渡す
        Protected Overrides Function PrepareText(ByVal cn As StandInConnection, ByVal strSql As String) As String
            Dim lstRest As New List(Of String)

            For Each strStatement As String In SplitStatements(strSql)
                Dim m As Match = rxUse.Match(strStatement)
                If m.Success Then
                    Connection.UseDatabase(UnBracket(m.Groups(1).Value))
                    Continue For
                End If

                m = rxBackup.Match(strStatement)
                If m.Success Then
                    Dim strOptions As String = m.Groups(3).Value
                    Dim mName As Match = rxName.Match(strOptions)
                    ' SQL Server writes a binary backup set on the server, but this stub writes a
                    ' SQL text dump. It reads only the database name, disk path, INIT and NAME,
                    ' and ignores any other WITH option.
                    BackupDatabase(UnBracket(m.Groups(1).Value),
                                   m.Groups(2).Value.Replace("''", "'"),
                                   Regex.IsMatch(strOptions, "\bINIT\b", RegexOptions.IgnoreCase),
                                   If(mName.Success, mName.Groups(1).Value.Replace("''", "'"), ""))
                    Continue For
                End If

                lstRest.Add(strStatement)
            Next

            Return Translate(String.Join(";", lstRest))
        End Function

        '[名前] の括弧を外す（]] は ]）
        Private Shared Function UnBracket(ByVal strName As String) As String
            If strName.StartsWith("[") AndAlso strName.EndsWith("]") Then
                Return strName.Substring(1, strName.Length - 2).Replace("]]", "]")
            End If
            Return strName
        End Function

        ''' <summary>
        ''' データベースの中身をバックアップファイルに書く（blnInit は上書き、でなければ追記）
        ''' </summary>
        Private Shared Sub BackupDatabase(ByVal strDbName As String, ByVal strDisk As String, ByVal blnInit As Boolean, ByVal strSetName As String)
            Dim strFile As String = BackupFilePath(strDisk)
            Dim strText As String

            Using cn As SqliteConnection = SqlConnection.OpenSqlDatabase(strDbName)
                strText = DumpDatabase(cn, "データベース: " & strDbName & vbLf &
                                           "バックアップ名: " & strSetName & vbLf &
                                           "作成日時: " & Now.ToString("yyyy/MM/dd HH:mm:ss"))
            End Using

            Try
                If blnInit Then
                    File.WriteAllText(strFile, strText, New UTF8Encoding(False))
                Else
                    File.AppendAllText(strFile, strText, New UTF8Encoding(False))
                End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                ' SqlClient reports a failed backup as a SqlException, but this stub throws an
                ' IOException that carries the underlying error.
                Throw New IOException("バックアップ デバイス '" & strDisk & "' を開けません。" & ex.Message & vbCrLf &
                                      "BACKUP DATABASE は異常終了しました。", ex)
            End Try
        End Sub

        '書き出し先：\ は /、ドライブ文字のパスは SqlData/<ドライブ>/… （ドライブの直下は常にある）
        Private Shared Function BackupFilePath(ByVal strDisk As String) As String
            Dim strPath As String = strDisk.Replace("\", "/")
            Dim m As Match = Regex.Match(strPath, "^([A-Za-z]):/*(.*)$", RegexOptions.Singleline)
            If m.Success Then
                Dim strDrive As String = Path.Combine(DataFolder(), m.Groups(1).Value.ToUpperInvariant())
                Directory.CreateDirectory(strDrive)
                strPath = Path.Combine(strDrive, m.Groups(2).Value)
            End If
            Return ResolvePath(strPath)
        End Function

    End Class

    ''' <summary>
    ''' SQL Server の読み取り結果（の代わり）
    ''' </summary>
    Public Class SqlDataReader
        Inherits StandInDataReader

        Friend Sub New(ByVal cm As SqliteCommand, ByVal cn As StandInConnection)
            MyBase.New(cm, cn)
        End Sub

    End Class

End Namespace
