Imports System.Data.SqlClient

''' <summary>
''' SQL文を実行して結果を DataTable に読み込むクラス
''' </summary>
Public Class ClsDbs

    Private StrSql As String
    Private Conn As SqlConnection
    Private DtTable As DataTable = New DataTable

    'コンストラクタでSQL文を受け取る
    Public Sub New(ByVal sql As String)
        StrSql = sql
    End Sub

    'コネクション
    Public Property PConn() As SqlConnection
        Get
            PConn = Conn
        End Get
        Set(ByVal Value As SqlConnection)
            Conn = Value
        End Set
    End Property

    '読み込んだ結果
    Public ReadOnly Property PTable() As DataTable
        Get
            PTable = DtTable
        End Get
    End Property

    'SQL文を実行して PTable に読み込む
    Public Sub Read()
        Dim cm As New SqlCommand
        Dim dr As SqlDataReader

        ' Each call builds a new table, so a table taken from PTable before this call keeps the
        ' earlier result.
        DtTable = New DataTable
        ' PConn must be set before Read. An open connection is reused, and this method closes only
        ' the reader, so the connection stays open afterwards.
        If Conn.State <> ConnectionState.Open Then
            Conn.Open()
        End If
        cm.Connection = Conn
        cm.CommandText = StrSql
        ' ExecuteReader runs before the Try, so a failing query throws with no reader open and
        ' nothing to close.
        dr = cm.ExecuteReader()
        Try
            For i As Integer = 0 To dr.FieldCount - 1
                ' Each column is typed Object, so cells keep the runtime types the reader returns,
                ' with DBNull for SQL nulls.
                DtTable.Columns.Add(dr.GetName(i), GetType(Object))
            Next
            Do While dr.Read()
                Dim row As DataRow = DtTable.NewRow()
                For i As Integer = 0 To dr.FieldCount - 1
                    ' Values are copied by ordinal, which matches the order the columns were added
                    ' above.
                    row(i) = dr(i)
                Next
                DtTable.Rows.Add(row)
            Loop
        Finally
            ' Closing in Finally releases the reader even when filling the table throws.
            dr.Close()
        End Try
    End Sub

End Class
