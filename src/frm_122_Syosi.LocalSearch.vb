' Runs the form's book search against one of three Jet database files under the startup folder,
' picked by the rad_Syosi, rad_TRC/rad_TRCUTF8 or rad_NAC radio buttons, and shows the hits in
' Grid_Date. Each search routine builds a grouped SELECT for the chosen table and appends the
' WHERE clause returned by its paired condition builder: CreateDG_MeiboList uses Kensaku, and
' CreateDG_MeiboList2 uses Kensaku2. Each then reads the rows into the shared DataTable tblDate
' and rebinds the grid. tblDate's columns are created once and kept, and every search clears only
' its rows. The Conect field is shared: CreateDG_MeiboList assigns it for the Bookdata source and
' CreateDG_MeiboList2 reads it.
Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

#Region "検索処理"
    ''' <summary>
    ''' Fills tblDate from the selected source and shows it in Grid_Date. Text columns come back
    ''' null-free, and the TRC sources also supply the nine extra columns.
    ''' </summary>
    Private Sub CreateDG_MeiboList()

        Dim strSQL As String
        Dim WhereSQL As String
        '接続文字列
        Dim Cn As New System.Data.OleDb.OleDbConnection
        'コマンドオブジェクト
        Dim cmd As New System.Data.OleDb.OleDbCommand
        Dim DR As System.Data.OleDb.OleDbDataReader

        'データクリア
        tblDate.Rows.Clear()

        ' Columns are defined only on the first search; later searches reuse them and clear only
        ' the rows. The order here is the order Rows.Add fills below, so the two lists must stay
        ' in step.
        If tblDate.Columns.Count = 0 Then
            '列（ヘッダー項目）設定
            tblDate.Columns.Clear()
            tblDate.Columns.Add(New System.Data.DataColumn("ISBN", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("書名", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("書名ふりがな", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("著者名", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("著者名ふりがな", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("出版社", GetType(System.String)))
            ' 出版年 and 価格 are numeric, so the raw database values are converted into Int32 and
            ' Int64 when a row is added; DBNull is kept as null.
            tblDate.Columns.Add(New System.Data.DataColumn("出版年", GetType(System.Int32)))
            tblDate.Columns.Add(New System.Data.DataColumn("価格", GetType(System.Int64)))
            tblDate.Columns.Add(New System.Data.DataColumn("叢書名等", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("頁数", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("分類記号", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("別置記号", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("件名", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("内容", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("判型", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("巻冊記号", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("付記事項", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("叢書名等かな", GetType(System.String)))

            ' This and the columns after it are filled only in TRC mode; the other sources add 18
            ' values, which leaves these cells null.
            tblDate.Columns.Add(New System.Data.DataColumn("登録番号", GetType(System.Double)))
            tblDate.Columns.Add(New System.Data.DataColumn("TRCMARCNO", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("図書記号", GetType(System.String)))

            tblDate.Columns.Add(New System.Data.DataColumn("注記", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("備考", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("副書名", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("副書名かな", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("学習件名", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("利用対象", GetType(System.String)))

        End If

        '検索条件
        WhereSQL = Kensaku()

        'SQL文
        strSQL = "SELECT IIF(ISNULL(ISBN),'',ISBN)As ISBN1,"
        strSQL = strSQL & vbCrLf
        ' Each text column is selected as IIF(ISNULL(x),'',x) AS x1, so nulls arrive as empty
        ' strings. The reader reads the aliased "1" names, not the table names.
        strSQL = strSQL & "IIF(ISNULL(書名),'',書名) AS 書名1, "
        strSQL = strSQL & vbCrLf

        strSQL = strSQL & "IIF(ISNULL(書名ふりがな),'',書名ふりがな)AS 書名ふりがな1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(著者名),'',著者名)AS 著者名1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(著者名ふりがな),'',著者名ふりがな)As 著者名ふりがな1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(出版社),'',出版社)AS 出版社1, "
        strSQL = strSQL & vbCrLf
        ' 出版年 and 価格 are selected without the null replacement, so a null stays DBNull in the
        ' numeric table columns.
        strSQL = strSQL & "出版年, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "価格, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(叢書名等),'',叢書名等)AS 叢書名等1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(頁数),'',頁数)As 頁数1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(分類記号),'',分類記号)AS 分類記号1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISnull(別置記号),'',別置記号)As 別置記号1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(件名),'',件名)AS 件名1, "
        strSQL = strSQL & vbCrLf

        ' Only the content column and the extra fields differ between sources; the select items
        ' before and after this block are shared.
        If rad_Syosi.Checked = True Then


            strSQL = strSQL & "IIF(ISNULL(内容),'',内容)As 内容1, "
            strSQL = strSQL & vbCrLf
        ElseIf rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            ' In TRC and NAC data the content column is 内容紹介, and it is aliased to 内容1 so the
            ' shared reader code finds it under one name.
            strSQL = strSQL & "IIF(ISNULL(内容紹介),'',内容紹介) AS 内容1, "
            strSQL = strSQL & vbCrLf
            strSQL = strSQL & "登録番号,"
            strSQL = strSQL & vbCrLf
            strSQL = strSQL & "IIF(ISNULL(TRCMARCNO),'',TRCMARCNO) AS TRCMARCNO1, "
            strSQL = strSQL & vbCrLf


            ' These and the columns on the next line are selected unaliased, so the TRC Rows.Add
            ' reads them by their own names, for example DR("注記").
            strSQL = strSQL & "備考," & " 副書名," & " 副書名かな, " & vbCrLf

            strSQL = strSQL & "付記事項,注記, " & vbCrLf
        ElseIf rad_NAC.Checked = True Then

            strSQL = strSQL & "IIF(ISNULL(内容紹介),'',内容紹介) AS 内容1, "
            strSQL = strSQL & vbCrLf
            strSQL = strSQL & "登録番号,"
            strSQL = strSQL & vbCrLf
            strSQL = strSQL & "IIF(ISNULL(TRCMARCNO),'',TRCMARCNO) AS TRCMARCNO1, "
            strSQL = strSQL & vbCrLf
        End If
        strSQL = strSQL & "IIF(ISnull(判型),'',判型)As 判型1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(巻冊記号),'',巻冊記号)AS 巻冊記号1, "
        strSQL = strSQL & vbCrLf
        strSQL = strSQL & "IIF(ISNULL(付記事項),'',付記事項)As 付記事項1, "
        strSQL = strSQL & vbCrLf
        ' The last shared item has no trailing comma; every item added after it in TRC mode begins
        ' with its own comma.
        strSQL = strSQL & "IIF(ISNULL(叢書名等かな),'',叢書名等かな)AS 叢書名等かな1 " & vbCrLf
        If rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            ' 注記 and 学習件名 go through First() and get aliases; the TRC reader reads only 学習件名1 from
            ' these, and reads 注記 from the plain column above.
            strSQL = strSQL & " , First(注記) AS 注記1" & vbCrLf

            strSQL = strSQL & " , First(学習件名) AS 学習件名1" & vbCrLf

            strSQL = strSQL & " , IIF(ISNULL(利用対象),'',利用対象) AS 利用対象1" & vbCrLf
        End If

        If rad_Syosi.Checked = True Then


            strSQL = strSQL & " FROM Bookdata " & vbCrLf
        ElseIf rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            ' ID and 図書記号 are added to the select list only for TRC; ID is also the grouping key
            ' and the sort order below.
            strSQL = strSQL & ",ID, 図書記号 " & vbCrLf

            strSQL = strSQL & "FROM Trcd " & vbCrLf
        ElseIf rad_NAC.Checked = True Then

            strSQL = strSQL & "FROM MarcData " & vbCrLf
        End If

        ' An empty condition string means no WHERE clause, so every row of the table is returned.
        If WhereSQL <> "" Then
            strSQL = strSQL & WhereSQL & vbCrLf
        End If

        If rad_Syosi.Checked Then

            ' Grouping by every selected column collapses rows that are identical in all of them
            ' into a single result row.
            strSQL = strSQL & "GROUP BY Bookdata.ISBN, Bookdata.書名, Bookdata.書名ふりがな, Bookdata.著者名, Bookdata.著者名ふりがな, Bookdata.出版社, Bookdata.出版年, Bookdata.価格, Bookdata.叢書名等, Bookdata.頁数, Bookdata.分類記号, Bookdata.別置記号, Bookdata.件名, Bookdata.内容, Bookdata.判型, Bookdata.巻冊記号, Bookdata.付記事項, Bookdata.叢書名等かな" & vbCrLf


        ElseIf rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            ' Including Trcd.ID keeps records with identical text apart. 学習件名 is not in this list,
            ' which is why it is selected through First().
            strSQL = strSQL & "GROUP BY Trcd.ID,Trcd.書名ふりがな ,Trcd.書名, Trcd.著者名, Trcd.著者名ふりがな, Trcd.出版社, Trcd.出版年, Trcd.価格, Trcd.叢書名等, Trcd.頁数, Trcd.分類記号, Trcd.別置記号, Trcd.件名, Trcd.内容紹介, Trcd.判型, Trcd.巻冊記号, Trcd.付記事項, Trcd.ISBN,Trcd.叢書名等かな, Trcd.登録番号, Trcd.TRCMARCNO, Trcd.図書記号, " & vbCrLf
            strSQL = strSQL & "Trcd.注記,Trcd.備考, Trcd.副書名, Trcd.副書名かな "

            strSQL = strSQL & ",Trcd.利用対象 "

            ' Only the TRC sources get an explicit ORDER BY.
            strSQL = strSQL & " ORDER BY Trcd.ID"
        ElseIf rad_NAC.Checked = True Then
            strSQL = strSQL & "GROUP BY MarcData.ID,MarcData.書名ふりがな ,MarcData.書名, MarcData.著者名, MarcData.著者名ふりがな, MarcData.出版社, MarcData.出版年, MarcData.価格, MarcData.叢書名等, MarcData.頁数, MarcData.分類記号, MarcData.別置記号, MarcData.件名, MarcData.内容紹介, MarcData.判型, MarcData.巻冊記号, MarcData.付記事項, MarcData.ISBN,MarcData.叢書名等かな, MarcData.登録番号, MarcData.TRCMARCNO, MarcData.図書記号 " & vbCrLf

        End If
        'データクリア
        tblDate.Rows.Clear()


        '列（ヘッダー項目）設定
        If tblDate.Columns.Count = 0 Then Call CreateTable()

        'データベースから接続
        Try
            ' Each source has its own database file in the Bookdata folder under
            ' Application.StartupPath.
            If rad_Syosi.Checked = True Then
                ' The Bookdata string is also stored in Conect, which CreateDG_MeiboList2 uses as
                ' its connection string for the same source.
                Conect = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\BookData.mdb"
                Cn.ConnectionString = Conect
            ElseIf rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
                Cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\TrcDB.mdb"
            ElseIf rad_NAC.Checked = True Then
                Cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\NocsBook.mdb"
            End If

            cmd.Connection = Cn
            cmd.CommandText = strSQL

            'データセット作成
            'データセットを読み込み用に開く
            Cn.Open()

            '読み込むデータセット
            DR = cmd.ExecuteReader()
            'Mono の DataGrid は結び付けたままの空の表に行を足すと現在行が動かなくなるので、読み込む間は外す
            Me.Grid_Date.DataSource = Nothing
            'データがある場合
            If DR.HasRows = True Then
                ' Read is called once per row until it returns False; the HasRows check above
                ' skips the loop for an empty result.
                Do Until DR.Read = False
                    If rad_Syosi.Checked Then
                        ' Values are matched to tblDate columns by position, not by name. The 18
                        ' values here fill ISBN through 叢書名等かな.
                        tblDate.Rows.Add(DR("ISBN1"), CStr(DR("書名1")), DR("書名ふりがな1"), DR("著者名1"), DR("著者名ふりがな1"), DR("出版社1"), DR("出版年"), DR("価格"), DR("叢書名等1"), DR("頁数1"), DR("分類記号1"), DR("別置記号1"), DR("件名1"), DR("内容1"), DR("判型1"), DR("巻冊記号1"), DR("付記事項1"), DR("叢書名等かな1"))

                    ElseIf rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then

                        ' 27 values, one for every tblDate column, in the order the columns were
                        ' created.
                        tblDate.Rows.Add(DR("ISBN1"), CStr(DR("書名1")), DR("書名ふりがな1"), DR("著者名1"), DR("著者名ふりがな1"), DR("出版社1"), DR("出版年"), DR("価格"), DR("叢書名等1"), DR("頁数1"), DR("分類記号1"), DR("別置記号1"), DR("件名1"), DR("内容1"), DR("判型1"), DR("巻冊記号1"), DR("付記事項1"), DR("叢書名等かな1"), DR("登録番号"), DR("TRCMARCNO1"), DR("図書記号"), DR("注記"), DR("備考"), DR("副書名"), DR("副書名かな"), DR("学習件名1"), DR("利用対象1"))
                    ElseIf rad_NAC.Checked = True Then

                        tblDate.Rows.Add(DR("ISBN1"), CStr(DR("書名1")), DR("書名ふりがな1"), DR("著者名1"), DR("著者名ふりがな1"), DR("出版社1"), DR("出版年"), DR("価格"), DR("叢書名等1"), DR("頁数1"), DR("分類記号1"), DR("別置記号1"), DR("件名1"), DR("内容1"), DR("判型1"), DR("巻冊記号1"), DR("付記事項1"), DR("叢書名等かな1"))

                    End If

                    ' Each added row is marked unchanged at once, so tblDate never holds pending
                    ' additions.
                    tblDate.AcceptChanges()
                Loop
            End If

            ' Rebinding after the load lets the grid pick up the new rows and reset its current
            ' cell.
            Me.Grid_Date.DataSource = tblDate

            ' With no rows the copy button is disabled and the caption shows the no-data text.
            If tblDate.Rows.Count = 0 Then
                Me.btn_copy.Enabled = False
                Me.Grid_Date.CaptionText = "検索結果 - 該当データなし"
            Else
                Me.btn_copy.Enabled = True
                ' The position comes from the grid's current cell after the DataSource is set
                ' above. "#,###" adds thousands separators, for example "[ 1 / 1,234 ]".
                Me.Grid_Date.CaptionText = "検索結果　-　[ " & Format(Grid_Date.CurrentCell.RowNumber + 1, "#,###") & " / " & Format(tblDate.Rows.Count, "#,###") & " ]"

                ' Highlights the row the grid made current when it was rebound.
                Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
            End If


        Catch ex As Exception
            ' The full exception text is shown in a message box; the Finally block closes the
            ' connection again on every path.
            If Cn IsNot Nothing Then Cn.Close()
            MessageBox.Show(ex.ToString)
        Finally
            If Cn IsNot Nothing Then Cn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Builds the WHERE clause for CreateDG_MeiboList from the form's text boxes. Each non-empty
    ''' box adds one condition, joined with AND in a fixed order: ISBN, title, title reading,
    ''' series, author, author reading, publisher. Returns an empty string when every box is empty.
    ''' </summary>
    Private Function Kensaku() As Object
        Dim TSQL As String
        Dim SEQL As String = ""

        Dim yomi_KensakuMei As String = ""
        Dim Kensaku1 As String = ""
        Dim yomi_Chosha As String = ""
        Dim Chosha As String = ""

        Dim No As String = txt_No.Text
        Dim IsbnNo As String = ""
        Dim IsbnJoken1 As String = ""
        Dim IsbnJoken2 As String = ""
        Dim IsbnPart1 As String
        Dim IsbnPart2 As String
        Dim IsbnPart3 As String
        Dim yomi_Kensaku As String = ""
        Dim Sosyo As String = ""

        'ISBN　検索条件
        If rad_Syosi.Checked = True Then
            No = Replace(No, "-", "")
            ' For Bookdata the hyphen-free number is first cut to nine digits: 10 characters lose
            ' the last one, and 13 lose the first three and the last one. The result then passes
            ' through ISBN_13. Other lengths are left as typed.
            If No <> "" Then
                '-なしならISBN分解
                If No.Length = 9 Then
                    No = ISBN_13(No)
                ElseIf No.Length = 10 Then
                    No = No.Substring(0, 9)
                    No = ISBN_13(No)
                ElseIf No.Length = 13 Then
                    No = No.Substring(3, 9)
                    No = ISBN_13(No)
                Else
                    No = No
                End If
            End If
            ' The decision uses the box's own length, so input of only hyphens still adds a
            ' condition built from the emptied number.
            If txt_No.TextLength > 0 Then
                IsbnNo = Replace(No, "-", "")
                ' The case is chosen by the length of ISBN_13's output with hyphens removed.
                Select Case IsbnNo.Length
                    Case 9
                        ' Example: 412345678 splits into 4, 123456 and 78, giving 4-123456-78. The
                        ' pattern adds four ? before and two after, the widths of 978- and -9 in a
                        ' hyphenated 13-digit form.
                        IsbnPart1 = IsbnNo.Substring(0, 1)
                        IsbnPart2 = IsbnNo.Substring(1, 6)
                        IsbnPart3 = IsbnNo.Substring(7, 2)
                        No = IsbnPart1 & "-" & IsbnPart2 & "-" & IsbnPart3
                        IsbnJoken1 = "????" & No & "??"
                        IsbnJoken1 = "ISBN " & MC.Str.ConvWhereCondition(IsbnJoken1, Nothing, Nothing)

                        SEQL = "WHERE " & IsbnJoken1

                    Case 10
                        ' Only the first nine of the ten characters are used, through the same
                        ' 1/6/2 split as the 9-digit case.
                        No = No.Substring(0, 9)

                        IsbnPart1 = IsbnNo.Substring(0, 1)
                        IsbnPart2 = IsbnNo.Substring(1, 6)
                        IsbnPart3 = IsbnNo.Substring(7, 2)
                        No = IsbnPart1 & "-" & IsbnPart2 & "-" & IsbnPart3
                        IsbnJoken2 = "????" & No & "??"
                        IsbnJoken2 = "ISBN " & MC.Str.ConvWhereCondition(IsbnJoken2, Nothing, Nothing)

                        SEQL = "WHERE " & IsbnJoken2

                    Case 13
                        ' Example: 9784123456789 becomes 978-4-123456-78-9 and is compared for
                        ' equality.
                        IsbnPart1 = IsbnNo.Substring(0, 3)
                        IsbnPart2 = IsbnNo.Substring(3, 1)
                        IsbnPart3 = IsbnNo.Substring(4, 6)
                        Dim IsbnPart4 As String = IsbnNo.Substring(10, 2)
                        Dim IsbnPart5 As String = IsbnNo.Substring(12, 1)
                        IsbnNo = IsbnPart1 & "-" & IsbnPart2 & "-" & IsbnPart3 & "-" & IsbnPart4 & "-" & IsbnPart5
                        ' Single quotes are doubled so the value stays inside its SQL string
                        ' literal.
                        SEQL = "WHERE ISBN='" & Replace(IsbnNo, "'", "''") & "' "

                    Case Else
                        SEQL = "WHERE ISBN='" & Replace(No, "'", "''") & "'"
                End Select
            End If
        Else
            If txt_No.TextLength > 0 Then
                ' For TRC and NAC the typed text, hyphens included, is used as the LIKE pattern.
                SEQL = "WHERE ISBN Like '" & Replace(No, "'", "''") & "'"
            End If
        End If


        '書名　検索条件
        If Len(txt_BookName.Text) > 0 Then
            ' With RadioButton1 checked the title gets a wildcard only at the end, a prefix match;
            ' otherwise it gets one on both sides, a contains match.
            If RadioButton1.Checked = True Then
                Kensaku1 = txt_BookName.Text & "*"
                TSQL = "書名 " & MC.Str.ConvWhereCondition(Kensaku1, Nothing, Nothing)

            Else
                Kensaku1 = "*" & txt_BookName.Text & "*"
                TSQL = "書名 " & MC.Str.ConvWhereCondition(Kensaku1, Nothing, Nothing)

            End If
            ' The first condition opens the clause with WHERE, and each later one is appended
            ' after AND.
            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If

        '書名よみ　検索条件
        If Len(txt_YomiBook.Text) > 0 Then
            ' Same prefix or contains choice for the title reading, driven by RadioButton3.
            If RadioButton3.Checked = True Then
                yomi_KensakuMei = txt_YomiBook.Text & "%"
                TSQL = "書名ふりがな " & MC.Str.ConvWhereCondition(yomi_KensakuMei, Nothing, Nothing)

            Else
                yomi_Kensaku = "%" & txt_YomiBook.Text & "%"
                TSQL = "書名ふりがな " & MC.Str.ConvWhereCondition(yomi_Kensaku, Nothing, Nothing)

            End If
            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If

        End If
        '叢書名　検索条件
        If Len(txt_Series.Text) > 0 Then
            ' Series name, with RadioButton5 choosing prefix or contains.
            If RadioButton5.Checked = True Then
                Sosyo = txt_Series.Text & "%"
                TSQL = "叢書名等 " & MC.Str.ConvWhereCondition(Sosyo, Nothing, Nothing)

            Else
                Sosyo = "%" & txt_Series.Text & "%"
                TSQL = "叢書名等 " & MC.Str.ConvWhereCondition(Sosyo, Nothing, Nothing)

            End If
            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If
        '著者名　検索条件
        If Len(txt_Author.Text) > 0 Then
            ' Author name, with RadioButton7 choosing prefix or contains.
            If RadioButton7.Checked = True Then
                Chosha = txt_Author.Text & "%"
                TSQL = "著者名 " & MC.Str.ConvWhereCondition(Chosha, Nothing, Nothing)

            Else
                Chosha = "%" & txt_Author.Text & "%"
                TSQL = "著者名 " & MC.Str.ConvWhereCondition(Chosha, Nothing, Nothing)

            End If

            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If

        '著者ふりがな　検索条件
        If Len(txt_YomiAuthor.Text) > 0 Then
            ' Author reading, with RadioButton9 choosing prefix or contains.
            If RadioButton9.Checked = True Then
                yomi_Chosha = txt_YomiAuthor.Text & "%"
                TSQL = "著者名ふりがな " & MC.Str.ConvWhereCondition(yomi_Chosha, Nothing, Nothing)

            Else
                yomi_Chosha = "%" & txt_YomiAuthor.Text & "%"
                TSQL = "著者名ふりがな " & MC.Str.ConvWhereCondition(yomi_Chosha, Nothing, Nothing)

            End If

            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If

        '出版社
        If Len(txt_Publish.Text) > 0 Then
            ' The publisher text is passed as typed, with no wildcard added.
            TSQL = "出版社" & MC.Str.ConvWhereCondition(txt_Publish.Text, Nothing, Nothing)

            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If

        ' Returned through the function name; the caller stores it as a String.
        Kensaku = SEQL
    End Function
    ''' <summary>
    ''' A variant of CreateDG_MeiboList that selects the raw columns without null replacement or
    ''' aliases, takes conditions from Kensaku2 and reads the same 18 values for every source.
    ''' </summary>
    Private Sub CreateDG_MeiboList2()

        Dim strSQL As String
        Dim WhereSQL As String
        '接続文字列
        Dim Cn As New System.Data.OleDb.OleDbConnection
        'コマンドオブジェクト
        Dim cmd As New System.Data.OleDb.OleDbCommand
        Dim DR As System.Data.OleDb.OleDbDataReader

        '列（ヘッダー項目）設定
        If tblDate.Columns.Count = 0 Then
            ' Creates the first 21 columns; 注記 through 利用対象 are added only by CreateDG_MeiboList,
            ' and only when it runs first on an empty table.
            tblDate.Columns.Clear()
            tblDate.Columns.Add(New System.Data.DataColumn("ISBN", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("書名", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("書名ふりがな", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("著者名", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("著者名ふりがな", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("出版社", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("出版年", GetType(System.Int32)))
            tblDate.Columns.Add(New System.Data.DataColumn("価格", GetType(System.Int64)))
            tblDate.Columns.Add(New System.Data.DataColumn("叢書名等", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("頁数", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("分類記号", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("別置記号", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("件名", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("内容", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("判型", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("巻冊記号", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("付記事項", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("叢書名等かな", GetType(System.String)))

            tblDate.Columns.Add(New System.Data.DataColumn("登録番号", GetType(System.Double)))
            tblDate.Columns.Add(New System.Data.DataColumn("TRCMARCNO", GetType(System.String)))
            tblDate.Columns.Add(New System.Data.DataColumn("図書記号", GetType(System.String)))
        End If

        '検索条件
        WhereSQL = Kensaku2()

        'SQL文
        strSQL = "SELECT ISBN, " & vbCrLf
        strSQL = strSQL & "書名, " & vbCrLf
        strSQL = strSQL & "書名ふりがな, " & vbCrLf
        strSQL = strSQL & "著者名, " & vbCrLf
        strSQL = strSQL & "著者名ふりがな, " & vbCrLf
        strSQL = strSQL & "出版社, " & vbCrLf
        strSQL = strSQL & "出版年, " & vbCrLf
        strSQL = strSQL & "価格, " & vbCrLf
        strSQL = strSQL & "叢書名等, " & vbCrLf
        strSQL = strSQL & "頁数, " & vbCrLf
        strSQL = strSQL & "分類記号, " & vbCrLf
        strSQL = strSQL & "別置記号, " & vbCrLf
        strSQL = strSQL & "件名, " & vbCrLf
        ' TRC and NAC store the content as 内容紹介, aliased to 内容 so the reader's DR("内容") works for
        ' all sources.
        If rad_Syosi.Checked = True Then
            strSQL = strSQL & "内容, " & vbCrLf
        Else
            strSQL = strSQL & "内容紹介 As 内容, " & vbCrLf
        End If
        strSQL = strSQL & "判型, " & vbCrLf
        strSQL = strSQL & "巻冊記号, " & vbCrLf
        strSQL = strSQL & "付記事項, " & vbCrLf
        strSQL = strSQL & "叢書名等かな " & vbCrLf
        If rad_Syosi.Checked = True Then
            strSQL = strSQL & "FROM Bookdata " & vbCrLf
        ElseIf rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
            strSQL = strSQL & "FROM Trcd " & vbCrLf
        ElseIf rad_NAC.Checked = True Then
            strSQL = strSQL & "FROM MarcData " & vbCrLf
        End If

        If WhereSQL <> "" Then
            strSQL = strSQL & WhereSQL & vbCrLf
        End If

        If rad_Syosi.Checked Then
            strSQL = strSQL & "GROUP BY ISBN, 書名, 書名ふりがな, 著者名, 著者名ふりがな, 出版社, 出版年, 価格, 叢書名等, 頁数, 分類記号, 別置記号, 件名, 内容, 判型, 巻冊記号, 付記事項, 叢書名等かな" & vbCrLf
        Else
            ' Same grouping for TRC and NAC, but on 内容紹介, and without ID, so identical records
            ' merge into one row.
            strSQL = strSQL & "GROUP BY ISBN, 書名, 書名ふりがな, 著者名, 著者名ふりがな, 出版社, 出版年, 価格, 叢書名等, 頁数, 分類記号, 別置記号, 件名, 内容紹介, 判型, 巻冊記号, 付記事項, 叢書名等かな" & vbCrLf
        End If

        '列（ヘッダー項目）設定
        If tblDate.Columns.Count = 0 Then Call CreateTable()

        'データベースから接続
        Try
            If rad_Syosi.Checked = True Then
                ' Reads Conect, so the Bookdata path works only if Conect already holds a
                ' connection string when this runs.
                Cn.ConnectionString = Conect
            ElseIf rad_TRC.Checked = True Or rad_TRCUTF8.Checked = True Then
                Cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\TrcDB.mdb"
            ElseIf rad_NAC.Checked = True Then
                Cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\Bookdata\NocsBook.mdb"
            End If
            cmd.Connection = Cn
            cmd.CommandText = strSQL

            'データセット作成
            'データセットを読み込み用に開く
            Cn.Open()

            '読み込むデータセット
            DR = cmd.ExecuteReader()
            'Mono の DataGrid は結び付けたままの空の表に行を足すと現在行が動かなくなるので、読み込む間は外す
            Me.Grid_Date.DataSource = Nothing
            'データがある場合
            If DR.HasRows = True Then
                Do Until DR.Read = False
                    ' 書名 can be null here because it is read raw; it passes through NZC with ""
                    ' before CStr. The other 17 values go in unchanged, so nulls stay DBNull.
                    tblDate.Rows.Add(DR("ISBN"), CStr(NZC(DR("書名"), "")), DR("書名ふりがな"), DR("著者名"), DR("著者名ふりがな"), DR("出版社"), DR("出版年"), DR("価格"), DR("叢書名等"), DR("頁数"), DR("分類記号"), DR("別置記号"), DR("件名"), DR("内容"), DR("判型"), DR("巻冊記号"), DR("付記事項"), DR("叢書名等かな"))

                    ' Marks the new row unchanged, as in CreateDG_MeiboList.
                    tblDate.AcceptChanges()
                Loop
            End If

            Me.Grid_Date.DataSource = tblDate
            If tblDate.Rows.Count = 0 Then
                Me.btn_copy.Enabled = False
                Me.Grid_Date.CaptionText = "検索結果 - 該当データなし"
            Else
                Me.btn_copy.Enabled = True
                ' Same position and total caption as CreateDG_MeiboList, built from the grid's
                ' current row after rebinding.
                Me.Grid_Date.CaptionText = "検索結果　-　[ " & Format(Grid_Date.CurrentCell.RowNumber + 1, "#,###") & " / " & Format(tblDate.Rows.Count, "#,###") & " ]"
                Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
            End If


        Catch ex As Exception
            If Cn IsNot Nothing Then Cn.Close()
            MessageBox.Show(ex.ToString)
        Finally
            If Cn IsNot Nothing Then Cn.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Builds the WHERE clause for CreateDG_MeiboList2. It matches Kensaku except for the Bookdata
    ''' ISBN step, which uses the typed text directly, with no hyphen removal and no ISBN_13 call.
    ''' </summary>
    Private Function Kensaku2() As Object
        Dim TSQL As String
        Dim SEQL As String = ""


        Dim yomi_KensakuMei As String = ""
        Dim Kensaku1 As String = ""
        Dim yomi_Chosha As String = ""
        Dim Chosha As String = ""
        Dim No As String = txt_No.Text
        Dim IsbnNo As String = ""
        Dim IsbnJoken1 As String = ""
        Dim IsbnJoken2 As String = ""

        Dim yomi_Kensaku As String = ""
        Dim Sosyo As String = ""

        'ISBN　検索条件
        If rad_Syosi.Checked = True Then
            If txt_No.TextLength > 0 Then
                ' Lengths count hyphens too, so 4-123456-78 (11 characters) takes the equality
                ' branch and not the 9-character pattern branch.
                Select Case No.Length
                    Case 9
                        IsbnJoken1 = No
                        IsbnJoken1 = "ISBN " & MC.Str.ConvWhereCondition(IsbnJoken1, Nothing, Nothing)
                        SEQL = "WHERE " & IsbnJoken1
                    Case 10
                        ' Example: 4123456789 is cut to 412345678 and passed on as the pattern,
                        ' with no hyphens or ? added.
                        No = No.Substring(0, 9)
                        IsbnJoken2 = No
                        IsbnJoken2 = "ISBN " & MC.Str.ConvWhereCondition(IsbnJoken2, Nothing, Nothing)
                        SEQL = "WHERE " & IsbnJoken2
                    Case 13
                        ' Any other length, 13 included, is compared with = against the text as
                        ' typed.
                        SEQL = "WHERE ISBN='" & Replace(No, "'", "''") & "' "
                    Case Else
                        SEQL = "WHERE ISBN ='" & Replace(No, "'", "''") & "' "
                End Select

            End If
        Else
            ' The other sources compare the box text, hyphens included, with LIKE, as Kensaku does.
            If txt_No.TextLength > 0 Then
                SEQL = "WHERE ISBN Like '" & Replace(No, "'", "''") & "'"
            End If
        End If


        '書名　検索条件
        If Len(txt_BookName.Text) > 0 Then
            ' Title condition, with the same prefix or contains choice as Kensaku.
            If RadioButton1.Checked = True Then
                Kensaku1 = txt_BookName.Text & "*"
                TSQL = "書名 " & MC.Str.ConvWhereCondition(Kensaku1, Nothing, Nothing)

            Else
                Kensaku1 = "*" & txt_BookName.Text & "*"
                TSQL = "書名 " & MC.Str.ConvWhereCondition(Kensaku1, Nothing, Nothing)

            End If
            ' The same WHERE-then-AND joining as in Kensaku.
            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If

        '書名よみ　検索条件
        If Len(txt_YomiBook.Text) > 0 Then
            ' Title reading condition, with RadioButton3 choosing prefix or contains.
            If RadioButton3.Checked = True Then
                yomi_KensakuMei = txt_YomiBook.Text & "%"
                TSQL = "書名ふりがな " & MC.Str.ConvWhereCondition(yomi_KensakuMei, Nothing, Nothing)

            Else
                yomi_Kensaku = "%" & txt_YomiBook.Text & "%"
                TSQL = "書名ふりがな " & MC.Str.ConvWhereCondition(yomi_Kensaku, Nothing, Nothing)

            End If
            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If

        End If
        '叢書名　検索条件
        If Len(txt_Series.Text) > 0 Then
            ' Series condition, with RadioButton5 choosing prefix or contains.
            If RadioButton5.Checked = True Then
                Sosyo = txt_Series.Text & "%"
                TSQL = "叢書名等 " & MC.Str.ConvWhereCondition(Sosyo, Nothing, Nothing)

            Else
                Sosyo = "%" & txt_Series.Text & "%"
                TSQL = "叢書名等 " & MC.Str.ConvWhereCondition(Sosyo, Nothing, Nothing)

            End If
            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If

        '著者名　検索条件
        If Len(txt_Author.Text) > 0 Then
            ' Author condition, with RadioButton7 choosing prefix or contains.
            If RadioButton7.Checked = True Then
                Chosha = txt_Author.Text & "%"
                TSQL = "著者名 " & MC.Str.ConvWhereCondition(Chosha, Nothing, Nothing)

            Else
                Chosha = "%" & txt_Author.Text & "%"
                TSQL = "著者名 " & MC.Str.ConvWhereCondition(Chosha, Nothing, Nothing)

            End If

            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If

        '著者ふりがな　検索条件
        If Len(txt_YomiAuthor.Text) > 0 Then
            ' Author reading condition, with RadioButton9 choosing prefix or contains.
            If RadioButton9.Checked = True Then
                yomi_Chosha = txt_YomiAuthor.Text & "%"
                TSQL = "著者名ふりがな " & MC.Str.ConvWhereCondition(yomi_Chosha, Nothing, Nothing)

            Else
                yomi_Chosha = "%" & txt_YomiAuthor.Text & "%"
                TSQL = "著者名ふりがな " & MC.Str.ConvWhereCondition(yomi_Chosha, Nothing, Nothing)

            End If

            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If


        '出版社
        If Len(txt_Publish.Text) > 0 Then
            ' The publisher text goes in as typed, with no wildcard, as in Kensaku.
            TSQL = "出版社" & MC.Str.ConvWhereCondition(txt_Publish.Text, Nothing, Nothing)

            If SEQL <> "" Then
                SEQL = SEQL & "AND " & TSQL
            Else
                SEQL = "WHERE " & TSQL
            End If
        End If


        ' Returns the clause, or an empty string when no box had text.
        Kensaku2 = SEQL
    End Function

#End Region

End Class
