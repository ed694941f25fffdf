'*******************************************************************************
' 代替部品：SQL Server と Jet/Access（.mdb）の共通部分
'
' この機械には SQL Server も Jet も無いので、SqlClient.vb と OleDb.vb の代替クラスが
' 文を SQLite（Mono.Data.Sqlite）に渡す。ここはその共通部分：
'   ・接続・コマンド・リーダー・パラメータの土台
'   ・データベースファイルを作成元スクリプト（.sql）から作る処理
'   ・方言の書き換え（ISNULL、First、Len、DELETE * FROM、N'…'）
'   ・パスの解決（\ を / に、大文字小文字を区別せずに探す）
'   ・バックアップ用の書き出し（スキーマと INSERT 文のテキスト）
'*******************************************************************************
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

Namespace StandIn

    ''' <summary>
    ''' 代替の共通処理
    ''' </summary>
    Public Module SqliteStandIn

        'SQL Server 代替のデータフォルダ（プログラムの隣）
        Public Function DataFolder() As String
            Return Path.Combine(Application.StartupPath, "SqlData")
        End Function

        ''' <summary>
        ''' \ を / にして絶対パスにし、既にあるフォルダ・ファイルは大文字小文字を区別せずに探して
        ''' 実際の名前に置き換える（SQLite は Mono のパス読み替えを通らないため）。
        ''' </summary>
        Public Function ResolvePath(ByVal strPath As String) As String
            Dim strFull As String = Path.GetFullPath(strPath.Replace("\", "/"))
            Dim strCur As String = "/"

            For Each strPart As String In strFull.Split("/"c)
                If strPart = "" Then Continue For
                Dim strNext As String = Path.Combine(strCur, strPart)
                If Directory.Exists(strCur) Then
                    Dim strNames() As String = Directory.GetFileSystemEntries(strCur).Select(Function(p) Path.GetFileName(p)).ToArray()
                    If Not strNames.Contains(strPart) Then
                        Dim strHit As String = strNames.FirstOrDefault(Function(n) String.Equals(n, strPart, StringComparison.OrdinalIgnoreCase))
                        If strHit IsNot Nothing Then strNext = Path.Combine(strCur, strHit)
                    End If
                End If
                strCur = strNext
            Next
            Return strCur
        End Function

        ''' <summary>
        ''' データベースファイルを開く。ファイルが無いときは作成元スクリプトから作る。
        ''' どちらも無ければ strMissing の文言で例外。
        ''' </summary>
        Public Function OpenDatabaseFile(ByVal strDbFile As String, ByVal strScript As String, ByVal strMissing As String) As SqliteConnection
            If Not File.Exists(strDbFile) AndAlso File.Exists(strScript) Then
                CreateFromScript(strDbFile, strScript)
            End If
            If Not File.Exists(strDbFile) Then
                Throw New FileNotFoundException(strMissing, strDbFile)
            End If

            Dim cn As New SqliteConnection("Data Source=" & strDbFile & ";Version=3")
            cn.Open()
            Return cn
        End Function

        'スクリプトを一時ファイルに流してから本来の名前にする（途中で失敗しても半端なファイルを残さない）
        Private Sub CreateFromScript(ByVal strDbFile As String, ByVal strScript As String)
            Dim strTmp As String = strDbFile & ".tmp"
            File.Delete(strTmp)
            Try
                Using cn As New SqliteConnection("Data Source=" & strTmp & ";Version=3")
                    cn.Open()
                    Using cm As SqliteCommand = cn.CreateCommand()
                        cm.CommandText = "PRAGMA synchronous = OFF;" & vbLf & File.ReadAllText(strScript)
                        cm.ExecuteNonQuery()
                    End Using
                End Using
                File.Delete(strDbFile)
                File.Move(strTmp, strDbFile)
            Finally
                File.Delete(strTmp)
            End Try
        End Sub

        '-------------------------------------------------------------------------------
        ' 方言の書き換え（文字列リテラル・[名前]・"名前" の中は触らない）
        '   ISNULL(x)      → (x IS NULL)      Jet：IIF の中の判定
        '   ISNULL(x, y)   → IFNULL(x, y)     T-SQL（SQLite では ISNULL はキーワード）
        '   First(x)       → MIN(x)           Jet の集計（使われる GROUP BY は主キー単位で1行ずつ）
        '   Len(x)         → LENGTH(x)
        '   DELETE * FROM  → DELETE FROM
        '   N'…'           → '…'
        '   'a' + x        → 'a' || x         文字列リテラルとの + は連結
        ' IIF はSQLiteにそのままある。
        '-------------------------------------------------------------------------------
        Public Function Translate(ByVal strSql As String) As String
            ' Only ISNULL, First, Len, DELETE *, the N prefix of literals and + next to a string
            ' literal are rewritten. Any other Jet or T-SQL syntax reaches SQLite as written,
            ' whereas the real servers would run it natively.
            Dim sb As New StringBuilder
            Dim i As Integer = 0

            Do While i < strSql.Length
                Dim c As Char = strSql(i)
                If c = "'"c OrElse c = "["c OrElse c = """"c Then
                    Dim j As Integer = SkipQuoted(strSql, i)
                    sb.Append(strSql, i, j - i)
                    i = j
                ElseIf IsNameChar(c) AndAlso Not Char.IsDigit(c) Then
                    Dim j As Integer = i
                    Do While j < strSql.Length AndAlso IsNameChar(strSql(j))
                        j += 1
                    Loop
                    Dim strWord As String = strSql.Substring(i, j - i)
                    Dim k As Integer = SkipSpace(strSql, j)
                    Dim blnCall As Boolean = k < strSql.Length AndAlso strSql(k) = "("c AndAlso (i = 0 OrElse strSql(i - 1) <> "."c)

                    Select Case strWord.ToUpperInvariant()
                        Case "N"
                            '直後が ' なら N を落とす
                            If j < strSql.Length AndAlso strSql(j) = "'"c Then strWord = ""
                            sb.Append(strWord)
                            i = j
                        Case "ISNULL"
                            If blnCall Then
                                Dim lstArgs As List(Of String) = Nothing
                                Dim e As Integer = ReadArguments(strSql, k, lstArgs)
                                If lstArgs.Count = 1 Then
                                    sb.Append("(").Append(Translate(lstArgs(0))).Append(" IS NULL)")
                                Else
                                    sb.Append("IFNULL(").Append(String.Join(",", lstArgs.Select(Function(a) Translate(a)))).Append(")")
                                End If
                                i = e
                            Else
                                sb.Append(strWord)
                                i = j
                            End If
                        Case "FIRST"
                            sb.Append(If(blnCall, "MIN", strWord))
                            i = j
                        Case "LEN"
                            sb.Append(If(blnCall, "LENGTH", strWord))
                            i = j
                        Case "DELETE"
                            sb.Append(strWord)
                            i = j
                            'DELETE * FROM の * を落とす
                            If k < strSql.Length AndAlso strSql(k) = "*"c Then
                                Dim m As Integer = SkipSpace(strSql, k + 1)
                                If String.Compare(strSql, m, "FROM", 0, 4, StringComparison.OrdinalIgnoreCase) = 0 Then
                                    sb.Append(" ")
                                    i = m
                                End If
                            End If
                        Case Else
                            sb.Append(strWord)
                            i = j
                    End Select
                ElseIf c = "+"c AndAlso (sb.ToString().TrimEnd().EndsWith("'") OrElse
                                         strSql.Substring(SkipSpace(strSql, i + 1)).StartsWith("'") OrElse
                                         strSql.Substring(SkipSpace(strSql, i + 1)).StartsWith("N'")) Then
                    '文字列リテラルと + でつなぐのは文字列の連結
                    sb.Append("||")
                    i += 1
                Else
                    sb.Append(c)
                    i += 1
                End If
            Loop

            Return sb.ToString()
        End Function

        '名前に使える文字（英数字・_・全角などASCII以外）
        Private Function IsNameChar(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse AscW(c) > 127
        End Function

        Private Function SkipSpace(ByVal s As String, ByVal i As Integer) As Integer
            Do While i < s.Length AndAlso Char.IsWhiteSpace(s(i))
                i += 1
            Loop
            Return i
        End Function

        ''' <summary>
        ''' s(i) の ' [ " から閉じまでを飛ばし、その次の位置を返す（'' と ]] と "" は中身）
        ''' </summary>
        Friend Function SkipQuoted(ByVal s As String, ByVal i As Integer) As Integer
            Dim chClose As Char = If(s(i) = "["c, "]"c, s(i))
            Dim j As Integer = i + 1
            Do While j < s.Length
                If s(j) = chClose Then
                    If j + 1 < s.Length AndAlso s(j + 1) = chClose Then
                        j += 2
                        Continue Do
                    End If
                    Return j + 1
                End If
                j += 1
            Loop
            Return s.Length
        End Function

        ''' <summary>
        ''' s(i) の ( から対応する ) までの引数を最上位のカンマで分けて返し、) の次の位置を返す
        ''' </summary>
        Private Function ReadArguments(ByVal s As String, ByVal i As Integer, ByRef lstArgs As List(Of String)) As Integer
            lstArgs = New List(Of String)
            Dim intDepth As Integer = 0
            Dim intStart As Integer = i + 1
            Dim j As Integer = i + 1
            Do While j < s.Length
                Select Case s(j)
                    Case "'"c, "["c, """"c
                        j = SkipQuoted(s, j)
                        Continue Do
                    Case "("c
                        intDepth += 1
                    Case ")"c
                        If intDepth = 0 Then
                            lstArgs.Add(s.Substring(intStart, j - intStart))
                            Return j + 1
                        End If
                        intDepth -= 1
                    Case ","c
                        If intDepth = 0 Then
                            lstArgs.Add(s.Substring(intStart, j - intStart))
                            intStart = j + 1
                        End If
                End Select
                j += 1
            Loop
            lstArgs.Add(s.Substring(intStart))
            Return s.Length
        End Function

        ''' <summary>
        ''' 文を最上位の ; で分ける（リテラルや [名前] の中の ; は分けない）。空の文は除く。
        ''' </summary>
        Public Function SplitStatements(ByVal strSql As String) As List(Of String)
            Dim lst As New List(Of String)
            Dim intStart As Integer = 0
            Dim i As Integer = 0
            Do While i < strSql.Length
                Select Case strSql(i)
                    Case "'"c, "["c, """"c
                        i = SkipQuoted(strSql, i)
                        Continue Do
                    Case ";"c
                        lst.Add(strSql.Substring(intStart, i - intStart))
                        intStart = i + 1
                End Select
                i += 1
            Loop
            lst.Add(strSql.Substring(intStart))
            Return lst.Where(Function(s) s.Trim() <> "").ToList()
        End Function

        ''' <summary>
        ''' データベースの中身をSQLのテキストにする（見出し、CREATE 文、全行の INSERT 文）
        ''' </summary>
        Public Function DumpDatabase(ByVal cn As SqliteConnection, ByVal strHeader As String) As String
            Dim sb As New StringBuilder
            Dim lstTables As New List(Of String)
            Dim lstOthers As New List(Of String)

            For Each strLine As String In strHeader.Split(CChar(vbLf))
                sb.Append("-- ").Append(strLine).Append(vbLf)
            Next

            Using cm As SqliteCommand = cn.CreateCommand()
                cm.CommandText = "SELECT type, name, sql FROM sqlite_master WHERE sql IS NOT NULL AND name NOT LIKE 'sqlite_%' ORDER BY rowid"
                Using rd As SqliteDataReader = cm.ExecuteReader()
                    Do While rd.Read()
                        If CStr(rd("type")) = "table" Then
                            sb.Append(CStr(rd("sql"))).Append(";").Append(vbLf)
                            lstTables.Add(CStr(rd("name")))
                        Else
                            lstOthers.Add(CStr(rd("sql")) & ";")
                        End If
                    Loop
                End Using

                For Each strTable As String In lstTables
                    Dim strQuoted As String = """" & strTable.Replace("""", """""") & """"
                    Dim lstCols As New List(Of String)
                    cm.CommandText = "PRAGMA table_info(" & strQuoted & ")"
                    Using rd As SqliteDataReader = cm.ExecuteReader()
                        Do While rd.Read()
                            lstCols.Add("quote(""" & CStr(rd("name")).Replace("""", """""") & """)")
                        Loop
                    End Using

                    cm.CommandText = "SELECT " & String.Join(" || ',' || ", lstCols) & " FROM " & strQuoted & " ORDER BY rowid"
                    Using rd As SqliteDataReader = cm.ExecuteReader()
                        Do While rd.Read()
                            sb.Append("INSERT INTO ").Append(strQuoted).Append(" VALUES(").Append(CStr(rd(0))).Append(");").Append(vbLf)
                        Loop
                    End Using
                Next
            End Using

            For Each strSql As String In lstOthers
                sb.Append(strSql).Append(vbLf)
            Next
            Return sb.ToString()
        End Function

    End Module

    ''' <summary>
    ''' 接続の土台：開く・閉じる・破棄（閉じる・破棄は何度でもよい）。閉じると開いているリーダーも終わる。
    ''' </summary>
    Public MustInherit Class StandInConnection
        Implements IDisposable

        Private strConnection As String = ""
        Friend Lite As SqliteConnection
        Friend ReadOnly Readers As New List(Of StandInDataReader)

        Public Property ConnectionString() As String
            Get
                Return strConnection
            End Get
            Set(ByVal Value As String)
                strConnection = If(Value, "")
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                Return If(Lite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        '接続文字列が指すデータベースを開く（派生クラス）
        Protected MustOverride Function OpenDatabase() As SqliteConnection

        Public Sub Open()
            If Lite IsNot Nothing Then
                Throw New InvalidOperationException("接続は既に開いています。")
            End If
            If strConnection.Trim() = "" Then
                Throw New InvalidOperationException("ConnectionString プロパティが設定されていません。")
            End If
            Lite = OpenDatabase()
        End Sub

        Public Sub Close()
            For Each rd As StandInDataReader In Readers.ToArray()
                rd.Close()
            Next
            Readers.Clear()
            If Lite IsNot Nothing Then
                Lite.Close()
                Lite.Dispose()
                Lite = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        '開いたまま別のデータベースに切り替える（USE）
        Friend Sub SwitchTo(ByVal cnNew As SqliteConnection)
            Close()
            Lite = cnNew
        End Sub

        '接続文字列の値（キーは大文字小文字を区別しない）。無ければ ""
        Protected Function ConnectionValue(ByVal ParamArray strKeys() As String) As String
            ' Each part is split on ; with no handling of quotes, so a quoted value containing ;
            ' is cut short, unlike the real connection-string parser, which accepts it.
            For Each strPart As String In strConnection.Split(";"c)
                Dim intPos As Integer = strPart.IndexOf("="c)
                If intPos > 0 Then
                    Dim strKey As String = strPart.Substring(0, intPos).Trim()
                    If strKeys.Any(Function(k) String.Equals(k, strKey, StringComparison.OrdinalIgnoreCase)) Then
                        Return strPart.Substring(intPos + 1).Trim()
                    End If
                End If
            Next
            Return ""
        End Function

    End Class

    ''' <summary>
    ''' コマンドの土台：CommandText を書き換えて SQLite で実行する
    ''' </summary>
    Public MustInherit Class StandInCommand

        Private strText As String = ""
        Private ReadOnly prms As New StandInParameterCollection

        Public Property CommandText() As String
            Get
                Return strText
            End Get
            Set(ByVal Value As String)
                strText = If(Value, "")
            End Set
        End Property

        ''' <summary>
        ''' This property is kept but never read, so a StoredProcedure command is still sent as SQL
        ''' text, whereas the real commands would call the procedure named by CommandText.
        ''' </summary>
        Public Property CommandType() As CommandType = CommandType.Text
        Public Property CommandTimeout() As Integer = 30

        Public ReadOnly Property Parameters() As StandInParameterCollection
            Get
                Return prms
            End Get
        End Property

        '実行先の接続（派生クラスの Connection）
        Protected MustOverride Function CurrentConnection() As StandInConnection

        'パラメータを SQLite のコマンドに付ける（名前で／位置で）
        Protected MustOverride Sub BindParameters(ByVal cm As SqliteCommand)

        ''' <summary>
        ''' SQLite に渡す文にする。SQL Server の USE・BACKUP のようにここで済ませる文は取り除く。
        ''' 何も残らなければ ""。
        ''' </summary>
        Protected Overridable Function PrepareText(ByVal cn As StandInConnection, ByVal strSql As String) As String
            Return Translate(strSql)
        End Function

        Private Function CreateLiteCommand() As SqliteCommand
            Dim cn As StandInConnection = CurrentConnection()
            If cn Is Nothing OrElse cn.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("接続が開いていないため、コマンドを実行できません。")
            End If
            Dim strSql As String = PrepareText(cn, strText)
            If strSql.Trim() = "" Then Return Nothing

            Dim cm As SqliteCommand = cn.Lite.CreateCommand()
            cm.CommandText = strSql
            cm.CommandTimeout = CommandTimeout
            BindParameters(cm)
            Return cm
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cm As SqliteCommand = CreateLiteCommand()
                If cm Is Nothing Then Return -1
                Return cm.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' 読み取り用の SQLite コマンド。派生クラスの ExecuteReader がリーダーに包む（DELETE なども実行される）。
        ''' </summary>
        Protected Function ReaderCommand() As SqliteCommand
            Dim cm As SqliteCommand = CreateLiteCommand()
            If cm Is Nothing Then
                cm = CurrentConnection().Lite.CreateCommand()
                cm.CommandText = "SELECT NULL WHERE 0"
            End If
            Return cm
        End Function

    End Class

    ''' <summary>
    ''' リーダーの土台：現在行が無いのに Item を読むと例外（本物と同じ）
    ''' </summary>
    Public Class StandInDataReader

        Private ReadOnly cmLite As SqliteCommand
        Private ReadOnly rdLite As SqliteDataReader
        Private ReadOnly cnOwner As StandInConnection
        Private blnOnRow As Boolean = False
        Private blnClosed As Boolean = False

        ''' <summary>
        ''' No check is made for another open reader on the connection, unlike SqlClient without
        ''' MARS, which throws InvalidOperationException when a second reader is opened.
        ''' </summary>
        Friend Sub New(ByVal cm As SqliteCommand, ByVal cn As StandInConnection)
            cmLite = cm
            rdLite = cm.ExecuteReader()
            cnOwner = cn
            cn.Readers.Add(Me)
        End Sub

        Public Function Read() As Boolean
            blnOnRow = rdLite.Read()
            Return blnOnRow
        End Function

        Public ReadOnly Property HasRows() As Boolean
            Get
                Return rdLite.HasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount() As Integer
            Get
                Return rdLite.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return rdLite.GetName(i)
        End Function

        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return Item(rdLite.GetOrdinal(strName))
            End Get
        End Property

        ''' <summary>
        ''' 列の値。型は宣言に従う（INT→Integer、INTEGER→Long、NUMERIC→Decimal、FLOAT→Double、
        ''' 文字列→String、NULL→DBNull.Value）。式の列は値の型（整数→Long、実数→Double、文字列）。
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                If blnClosed Then
                    Throw New InvalidOperationException("リーダーが閉じているときに読み取ろうとしました。")
                End If
                If Not blnOnRow Then
                    Throw New InvalidOperationException("データが存在しないときに読み取ろうとしました。")
                End If
                Dim objValue As Object = rdLite.GetValue(i)
                'SQLite の REAL は Single で返るので Double にする
                If TypeOf objValue Is Single Then
                    ' Real providers return the Double stored for a float column, but here a
                    ' Single from SQLite is widened through Decimal, so 0.1F comes back as 0.1
                    ' rather than 0.100000001490116.
                    objValue = CDbl(CDec(objValue))
                End If
                Return objValue
            End Get
        End Property

        Public Sub Close()
            If blnClosed Then Exit Sub
            blnClosed = True
            blnOnRow = False
            rdLite.Close()
            cmLite.Dispose()
            cnOwner.Readers.Remove(Me)
        End Sub

    End Class

    ''' <summary>
    ''' パラメータ（名前と値）
    ''' </summary>
    Public Class StandInParameter
        Public Property ParameterName() As String
        Public Property Value() As Object
    End Class

    ''' <summary>
    ''' パラメータの集まり（AddWithValue・Clear）
    ''' </summary>
    Public Class StandInParameterCollection
        Private ReadOnly lst As New List(Of StandInParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As StandInParameter
            Dim prm As New StandInParameter With {.ParameterName = parameterName, .Value = value}
            lst.Add(prm)
            Return prm
        End Function

        Public Sub Clear()
            lst.Clear()
        End Sub

        Friend ReadOnly Property Items() As List(Of StandInParameter)
            Get
                Return lst
            End Get
        End Property
    End Class

End Namespace
