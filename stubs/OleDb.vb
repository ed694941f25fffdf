'*******************************************************************************
' 代替部品：Jet/Access（.mdb）（System.Data.OleDb の OleDbConnection・OleDbCommand・OleDbDataReader）
'
' この機械には Jet が無く、Mono の OleDb は NotImplementedException を出すので、文を SQLite
' （Mono.Data.Sqlite）に渡す。
'   ・接続文字列の Data Source=<パス>\X.mdb は、そのパスにある SQLite のファイル（\ は /、
'     フォルダ名・ファイル名は大文字小文字を区別せずに探す：Bookdata と BOOKDATA は同じ）。
'     初めて開くときに、隣の X.sql から作る。
'   ・パラメータは ? の位置で渡す（AddWithValue の名前は使わない）。
'*******************************************************************************
Imports System.IO
Imports Mono.Data.Sqlite
Imports prjSchoolPRO7.StandIn

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' .mdb への接続（の代わり）
    ''' </summary>
    Public Class OleDbConnection
        Inherits StandInConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        'Data Source のファイルを開く（無ければ隣の同名 .sql から作る）
        Protected Overrides Function OpenDatabase() As SqliteConnection
            Dim strSource As String = ConnectionValue("Data Source")
            If strSource = "" Then
                Throw New InvalidOperationException("接続文字列に Data Source がありません。")
            End If
            Dim strFile As String = ResolvePath(strSource)
            Dim strScript As String = ResolvePath(Path.Combine(Path.GetDirectoryName(strFile),
                                                               Path.GetFileNameWithoutExtension(strFile) & ".sql"))
            ' The real class opens the .mdb through the provider named in the connection string,
            ' but this stub ignores Provider and opens an SQLite file at that path, building it
            ' from the neighbouring .sql script when it is missing.
            Return OpenDatabaseFile(strFile, strScript, "ファイル '" & strSource & "' が見つかりませんでした。")
        End Function

    End Class

    ''' <summary>
    ''' .mdb へのコマンド（の代わり）
    ''' </summary>
    Public Class OleDbCommand
        Inherits StandInCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            Me.CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Property Connection() As OleDbConnection

        Protected Overrides Function CurrentConnection() As StandInConnection
            Return Connection
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(ReaderCommand(), Connection)
        End Function

        'パラメータは追加した順に ? へ（名前は使わない）
        Protected Overrides Sub BindParameters(ByVal cm As SqliteCommand)
            For Each prm As StandInParameter In Parameters.Items
                Dim prmLite As SqliteParameter = cm.CreateParameter()
                prmLite.Value = If(prm.Value, DBNull.Value)
                cm.Parameters.Add(prmLite)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' .mdb の読み取り結果（の代わり）
    ''' </summary>
    Public Class OleDbDataReader
        Inherits StandInDataReader

        Friend Sub New(ByVal cm As SqliteCommand, ByVal cn As StandInConnection)
            MyBase.New(cm, cn)
        End Sub

    End Class

End Namespace
