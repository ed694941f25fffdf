' Writes one bibliographic record into the Trcd table of an Access database under the application
' folder, and reads one setting from a SQL Server table. Syousai_Insert first settles the IN_図書記号1
' label and appends it to IN_請求番号1, then normalizes and filters the incoming strings. It then
' builds a positional INSERT in which every "?" is matched by one entry in paramValues, added in
' the same order. CReateTK returns the 図書記号項目 column of the first row of Ｔ＿基本情報 through its ByRef
' argument. Both methods report errors by showing the exception text in a message box and
' returning False.
Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only after ExecuteNonQuery completes. Every value is passed as a string
    ''' parameter. As a side effect, it appends the label and a space to IN_請求番号1 whether the label
    ''' was derived or already set.
    ''' </summary>
    Private Function Syousai_Insert(ByVal IN_著者名 As String, ByVal IN_著者名かな As String,
                                    ByVal IN_資料名 As String, ByVal IN_資料名かな As String, ByVal IN_叢書名 As String, ByVal IN_叢書名かな As String,
                                    ByVal IN_出版社 As String, ByVal IN_出版年 As String, ByVal IN_本体価格 As String,
                                    ByVal IN_頁数 As String, ByVal IN_内容紹介 As String, ByVal IN_件名 As String, ByVal IN_大きさ As String, ByVal IN_ISBN As String, ByVal IN_TRCMARCNO As String, ByVal IN_副書名 As String, ByVal IN_副書名かな As String,
                                    ByVal IN_ID As String, ByVal IN_学習件名 As String, ByVal IN_利用対象 As String,
                                    ByVal IN_分類記号 As String, ByVal IN_媒体種別CD As String, ByVal IN_別置記号 As String, ByVal IN_図書記号 As String, ByVal IN_巻冊記号 As String, ByVal IN_付記事項 As String, ByVal IN_登録番号 As String, ByVal IN_受入日 As String, ByVal IN_注記 As String, ByVal IN_備考 As String) As Boolean


        Dim strSQL As String

        'SQLパラメータ値
        Dim paramValues As New List(Of String)

        'DB接続文字列
        Dim connect As String
        Dim oConn_book As OleDb.OleDbConnection

        'DBに接続コマンド
        Dim oCom_book As OleDb.OleDbCommand

        Try
            ' The shelf label is derived only while IN_図書記号1 is unset. TK picks the source and
            ' length: 資料名1 takes the first kana character of the title and 著者名2 the first two of
            ' the author. A reading left with one character after quote removal gives that one
            ' character.
            If IsNull(IN_図書記号1) Then
                Select Case TK
                    Case "資料名1"
                        If IN_資料名かな = "" Then
                            IN_図書記号1 = ""
                        Else
                            ' Quotes are stripped before the first characters are taken, so a
                            ' reading such as "あおい" with quote marks around it yields あ and not a
                            ' quote mark.
                            IN_資料名かな = IN_資料名かな.Replace("""", "")

                            IN_図書記号1 = IN_資料名かな.Substring(0, 1)

                            IN_請求番号1 += IN_図書記号1 + " "
                        End If
                    Case "資料名2"
                        If IN_資料名かな = "" Then
                            IN_図書記号1 = ""
                        Else
                            IN_資料名かな = IN_資料名かな.Replace("""", "")
                            ' Strings.Left returns the whole string when it is shorter than the
                            ' count. For やまだ it gives やま.
                            IN_図書記号1 = Strings.Left(IN_資料名かな, 2)

                            IN_請求番号1 += IN_図書記号1 + " "
                        End If
                    Case "著者名1"
                        If IN_著者名かな = "" Then
                            IN_図書記号1 = ""
                        Else
                            IN_著者名かな = IN_著者名かな.Replace("""", "")
                            IN_図書記号1 = IN_著者名かな.Substring(0, 1)

                            IN_請求番号1 += IN_図書記号1 + " "
                        End If
                    Case "著者名2"
                        If IN_著者名かな = "" Then
                            IN_図書記号1 = ""
                        Else
                            IN_著者名かな = IN_著者名かな.Replace("""", "")
                            IN_図書記号1 = Strings.Left(IN_著者名かな, 2)

                            IN_請求番号1 += IN_図書記号1 + " "
                        End If

                End Select
            Else
                ' A label that is already set is still appended, with a trailing space. For
                ' example, ア adds "ア " to IN_請求番号1.
                IN_請求番号1 += IN_図書記号1 + " "
            End If

            ' Cuts each author string to at most 255 characters. Shorter values pass through
            ' unchanged.
            IN_著者名 = Strings.Left(IN_著者名, 255)
            IN_著者名かな = Strings.Left(IN_著者名かな, 255)

            ' StrConv with vbNarrow turns full-width characters into half-width ones, so ２２ｃｍ is
            ' stored as 22cm. The page count gets the same treatment below.
            IN_大きさ = StrConv(IN_大きさ, vbNarrow)
            If LenByte(IN_大きさ) <> Len(IN_大きさ) Then
            End If

            IN_頁数 = StrConv(IN_頁数, vbNarrow)

            ' Trim("0") removes the character 0 from both ends, so 0あいう0 becomes あいう. This runs
            ' after the label was taken, so the label comes from the untrimmed reading.
            IN_資料名かな = IN_資料名かな.Trim("0")

            strSQL = "Insert Into Trcd ("

            strSQL = strSQL + "ISBN, "
            strSQL = strSQL + "書名,"
            strSQL = strSQL + "書名ふりがな, "
            strSQL = strSQL + "叢書名等, "
            strSQL = strSQL + "叢書名等かな, "
            strSQL = strSQL + "著者名, "
            strSQL = strSQL + "著者名ふりがな, "
            strSQL = strSQL + "出版社, "
            strSQL = strSQL + "出版年, "
            strSQL = strSQL + "頁数, "
            strSQL = strSQL + "判型, "
            strSQL = strSQL + "価格, "
            strSQL = strSQL + "TRCMARCNO, "

            strSQL = strSQL + "内容紹介, "
            strSQL = strSQL + "件名,"
            strSQL = strSQL + "副書名, "
            strSQL = strSQL + "副書名かな,"
            strSQL = strSQL + "ID, "
            strSQL = strSQL + "学習件名, "
            strSQL = strSQL + "利用対象,"

            strSQL = strSQL + "分類記号,"
            strSQL = strSQL + "別置記号,"
            strSQL = strSQL + "図書記号,"
            strSQL = strSQL + "巻冊記号,"
            strSQL = strSQL + "付記事項,"
            strSQL = strSQL + "登録番号,"
            strSQL = strSQL + "受入日,"
            strSQL = strSQL + "注記,"
            strSQL = strSQL + "備考"
            strSQL = strSQL + ") "
            strSQL = strSQL + "VALUES("


            ' OleDb binds "?" markers by position, not by name. Each placeholder appended here
            ' must therefore be followed by exactly one paramValues.Add in the same column order.
            strSQL = strSQL + "?,"
            paramValues.Add(IN_ISBN)


            ' Straight apostrophes in the title, series and their readings are replaced by the
            ' full-width ’. In the classification and later fields they are removed instead.
            IN_資料名 = Replace(IN_資料名, "'", "’")
            strSQL = strSQL + "?,"
            paramValues.Add(IN_資料名)

            IN_資料名かな = Replace(IN_資料名かな, "'", "’")
            strSQL = strSQL + "?,"
            paramValues.Add(IN_資料名かな)

            IN_叢書名 = Replace(IN_叢書名, "'", "’")
            strSQL = strSQL + "?,"
            paramValues.Add(IN_叢書名)

            IN_叢書名かな = Replace(IN_叢書名かな, "'", "’")
            strSQL = strSQL + "?,"
            paramValues.Add(IN_叢書名かな)

            strSQL = strSQL + "?,"
            paramValues.Add(IN_著者名)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_著者名かな)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_出版社)

            ' An empty year is written as a literal Null and adds no parameter, which keeps the
            ' markers and the values aligned. Price, ID and registration number follow the same
            ' rule.
            If IN_出版年 = "" Then
                strSQL = strSQL + "Null,"
            Else
                strSQL = strSQL + "?,"
                paramValues.Add(IN_出版年)
            End If

            strSQL = strSQL + "?,"
            paramValues.Add(IN_頁数)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_大きさ)

            If IN_本体価格 = "" Then
                strSQL = strSQL + "Null,"
            Else
                strSQL = strSQL + "?,"
                paramValues.Add(IN_本体価格)
            End If

            strSQL = strSQL + "?,"
            paramValues.Add(IN_TRCMARCNO)

            strSQL = strSQL + "?,"
            paramValues.Add(IN_内容紹介)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_件名)
            strSQL = strSQL + "?,"
            paramValues.Add(Trim(IN_副書名))
            strSQL = strSQL + "?,"
            paramValues.Add(Trim(IN_副書名かな))
            If IN_ID = "" Then
                strSQL = strSQL + "Null,"
            Else
                strSQL = strSQL + "?,"
                paramValues.Add(IN_ID)
            End If
            strSQL = strSQL + "?,"
            paramValues.Add(IN_学習件名)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_利用対象)
            IN_分類記号 = Replace(IN_分類記号, "'", "")
            ' Any value that IsNumeric rejects is stored as an empty string. For example, 913.6 is
            ' kept, while K913 becomes "".
            If Not IsNumeric(IN_分類記号) Then
                IN_分類記号 = ""
            End If
            IN_別置記号 = Replace(IN_別置記号, "'", "")
            Dim 資料名 As String = ""
            Dim 分類 As String = ""
            Dim 読み裏 As String = ""
            IN_媒体種別CD = Replace(IN_媒体種別CD, "'", "")

            Select Case IN_媒体種別CD
                Case "E"
                    資料名 = "絵本"
                Case "P"
                    資料名 = "紙芝居"
                Case ""
                    資料名 = ""
            End Select

            If 読み裏 <> "" Then
                読み裏 = IN_媒体種別CD
            Else
                読み裏 = IN_媒体種別CD
            End If
            読み裏 = Trim(読み裏)
            If IN_分類記号 <> "" Then
                分類 = IN_分類記号.Substring(0, 1)
            Else
                分類 = "NULL"
            End If

            If 読み裏 <> "" Then
                読み裏 = 読み裏 & " " & IN_分類記号
            Else
                読み裏 = IN_分類記号
            End If
            読み裏 = Trim(読み裏)
            If 読み裏 <> "" Then
                読み裏 = 読み裏 & " " & IN_図書記号
            Else
                読み裏 = IN_図書記号
            End If

            読み裏 = Trim(読み裏)

            IN_巻冊記号 = Replace(IN_巻冊記号, "'", "")

            ' Checks each position from 0 to length minus one. The first non-digit clears the
            ' whole volume mark, so 上 or 2a gives "". An empty input skips the loop.
            For i As Integer = 0 To Len(IN_巻冊記号) - 1
                If Char.IsNumber(IN_巻冊記号.Substring(i)) = False Then
                    IN_巻冊記号 = ""
                    Exit For
                End If
            Next

            ' Narrowing comes after the digit check, so a full-width ３ is already accepted by
            ' Char.IsNumber and is stored as 3.
            IN_巻冊記号 = StrConv(IN_巻冊記号, vbNarrow)

            ' Values longer than 4 characters keep only their first 3, so 12345 becomes 123. A
            ' value of exactly 4 characters is kept whole.
            If Len(IN_巻冊記号) > 4 Then
                IN_巻冊記号 = IN_巻冊記号.Substring(0, 3)
                ' In both branches the mark is cleared when LenByte and Len disagree.
                If LenByte(IN_巻冊記号) <> Len(IN_巻冊記号) Then
                    IN_巻冊記号 = ""
                End If
            Else
                If LenByte(IN_巻冊記号) <> Len(IN_巻冊記号) Then
                    IN_巻冊記号 = ""
                End If
            End If

            読み裏 = Trim(読み裏)

            If 読み裏 <> "" Then
                読み裏 = 読み裏 & " " & IN_巻冊記号
            Else
                読み裏 = IN_巻冊記号
            End If

            読み裏 = Trim(読み裏)

            ' Apostrophes are removed outright from the label, registration number, appendix, note
            ' and remarks before they are bound.
            IN_図書記号 = Replace(IN_図書記号, "'", "")

            IN_登録番号 = Replace(IN_登録番号, "'", "")
            IN_登録番号 = Replace(IN_登録番号, "'", "")

            IN_付記事項 = Replace(IN_付記事項, "'", "")
            IN_注記 = Replace(IN_注記, "'", "")
            IN_備考 = Replace(IN_備考, "'", "")

            strSQL = strSQL + "?,"
            paramValues.Add(IN_分類記号)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_別置記号)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_図書記号)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_巻冊記号)
            strSQL = strSQL + "?,"
            paramValues.Add(IN_付記事項)

            If IN_登録番号 = "" Then
                strSQL = strSQL + "Null,"
            Else
                strSQL = strSQL + "?,"
                paramValues.Add(IN_登録番号)
            End If

            ' An empty date and the text 0:00:00 both store Null.
            If (IN_受入日 = "") Or (IN_受入日 = "0:00:00") Then
                strSQL = strSQL + "Null,"
            Else
                strSQL = strSQL + "?,"
                paramValues.Add(IN_受入日)
            End If

            strSQL = strSQL + "?,"
            paramValues.Add(IN_注記)
            ' The last marker closes the VALUES list.
            strSQL = strSQL + "?)"
            paramValues.Add(IN_備考)


            ' Uses the Jet 4.0 OLE DB provider on BOOKDATA\TrcDB.mdb inside
            ' Application.StartupPath.
            connect = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + Application.StartupPath + "\BOOKDATA\TrcDB.mdb"
            oConn_book = New OleDb.OleDbConnection(connect) 'DBに接続

            oCom_book = New OleDb.OleDbCommand(strSQL, oConn_book) 'DBに接続コマンド
            For Each paramValue As String In paramValues
                ' If(paramValue, "") binds Nothing as an empty string. Every parameter shares the
                ' name "?" because only its position matters.
                oCom_book.Parameters.AddWithValue("?", If(paramValue, ""))
            Next


            ' The connection opens only after the command and all parameters are built. The
            ' statement therefore runs on a connection that is held just for this one execute.
            oConn_book.Open()
            oCom_book.ExecuteNonQuery() 'SQL文実行
            oConn_book.Close()     'DBを閉じる

            Syousai_Insert = True
        Catch ex As Exception
            ' Any failure, including a bad Substring or a database error, is shown and then turned
            ' into a False return. The connection is closed if it was created.
            MessageBox.Show(ex.ToString)
            If oConn_book IsNot Nothing Then oConn_book.Close()
            Syousai_Insert = False
        End Try
    End Function

    ''' <summary>
    ''' Reports the result through rTK. It returns True when a row exists, even if the column is
    ''' Null, in which case rTK is "". It returns False with rTK set to "" when the table has no
    ''' rows. It returns False with rTK left untouched when an exception occurs.
    ''' </summary>
    Private Function CReateTK(ByRef rTK As String) As Boolean
        Dim strSQL As String = ""               '親文字列設定用

        Dim Connection As New SqlClient.SqlConnection
        Dim SqlCom As New SqlClient.SqlCommand
        Dim Myrd As SqlClient.SqlDataReader = Nothing

        strSQL = "SELECT  図書記号項目 "
        strSQL = strSQL & " FROM Ｔ＿基本情報 "

        Try
            '接続文字設定
            Connection.ConnectionString = SvrConnection1
            ' Uses the connection string held in SvrConnection1 to reach SQL Server.
            SqlCom.Connection = Connection
            SqlCom.CommandText = strSQL

            '接続
            Connection.Open()
            '   SQL実行します
            Myrd = SqlCom.ExecuteReader
            If Myrd.HasRows Then
                ' Only the first row returned is read. Any further rows are ignored.
                Myrd.Read()
                ' DBNull is checked first because assigning it to a String would throw. A Null
                ' setting becomes "".
                If Myrd("図書記号項目") Is DBNull.Value Then

                    rTK = ""
                Else

                    rTK = Myrd("図書記号項目")

                End If
                Return True
            Else
                rTK = ""
                Return False
            End If

        Catch Exp As Exception
            MessageBox.Show(Exp.ToString)
            Return False
        Finally
            ' The reader is closed before the connection in every path, including the early Return
            ' statements, because Finally runs after them.
            If Myrd IsNot Nothing Then
                Myrd.Close()
            End If
            If Connection IsNot Nothing Then
                ' 切断
                Connection.Close()
            End If
        End Try

    End Function


End Class
