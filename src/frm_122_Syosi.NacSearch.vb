Option Explicit On

Imports System.Data.SqlClient

Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "


#End Region

    '***********************************************************************************************
    'ProcNAme   :NDL-DATAの検索処理
    '
    'Parameter  :無し
    '
    'Return     :検索
    '***********************************************************************************************
    Private Function CreateDG_MeiboList_NAC() As Boolean

        Dim sqlcon As New SqlConnection
        Dim sqlcom As New SqlCommand
        Dim r As SqlDataReader
        Dim wSelect As String

        Dim strKensaku As String                 '検索条件


        '前回の検索結果のクリア
        tblDate.Rows.Clear()
        ' Columns are built only when the table has none, so the first search run fixes the
        ' layout. tblDate is shared with CreateDG_MeiboList_JPN2, which adds the same first 19
        ' columns but puts 注記 where TRCMARCNO is here. Whichever method runs first on an empty
        ' table decides that 20th column for every later search.
        If tblDate.Columns.Count = 0 Then
            tblDate.Columns.Clear()
            '列作成
            tblDate.Columns.Add(New DataColumn("ISBN", GetType(String)))
            tblDate.Columns.Add(New DataColumn("書名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("書名ふりがな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("著者名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("著者名ふりがな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("出版社", GetType(String)))
            ' 出版年 and 価格 are the only columns not wrapped in ISNULL in the query below, so a NULL
            ' arrives as DBNull, which these typed columns accept.
            tblDate.Columns.Add(New DataColumn("出版年", GetType(Integer)))
            tblDate.Columns.Add(New DataColumn("価格", GetType(Long)))
            tblDate.Columns.Add(New DataColumn("叢書名等", GetType(String)))
            tblDate.Columns.Add(New DataColumn("頁数", GetType(String)))
            tblDate.Columns.Add(New DataColumn("分類記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("別置記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("件名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("内容", GetType(String)))
            tblDate.Columns.Add(New DataColumn("判型", GetType(String)))
            tblDate.Columns.Add(New DataColumn("巻冊記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("付記事項", GetType(String)))
            tblDate.Columns.Add(New DataColumn("叢書名等かな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("登録番号", GetType(Double)))

            'TRC_MARC
            tblDate.Columns.Add(New DataColumn("TRCMARCNO", GetType(String)))
            tblDate.Columns.Add(New DataColumn("図書記号", GetType(String)))

        End If

        ' Kensaku returns the filter text, which is placed as-is between FROM and GROUP BY. An
        ' empty result means every row of Bookdata is read.
        strKensaku = CStr(Kensaku())


        ' Each text column is wrapped in ISNULL so a NULL comes back as "", and it gets an alias
        ' ending in "1". The reader loop fetches values by these aliases, so renaming one here
        ' means changing the matching r("...") lookup too.
        wSelect = "SELECT ISNULL(ISBN,'')As ISBN1,"
        wSelect += vbCrLf + "ISNULL(書名,'') AS 書名1, "
        wSelect += vbCrLf + "ISNULL(書名ふりがな,'')AS 書名ふりがな1, "
        wSelect += vbCrLf + "ISNULL(著者名,'')AS 著者名1, "
        wSelect += vbCrLf + "ISNULL(著者名ふりがな,'')As 著者名ふりがな1, "
        wSelect += vbCrLf + "ISNULL(出版社,'')AS 出版社1, "
        wSelect += vbCrLf + "出版年, "
        wSelect += vbCrLf + "価格, "
        wSelect += vbCrLf + "ISNULL(叢書名等,'')AS 叢書名等1, "
        wSelect += vbCrLf + "ISNULL(頁数,'')As 頁数1, "
        wSelect += vbCrLf + "ISNULL(分類記号,'')AS 分類記号1, "
        wSelect += vbCrLf + "ISNULL(別置記号,'')As 別置記号1, "
        wSelect += vbCrLf + "ISNULL(件名,'')AS 件名1, "
        wSelect += vbCrLf + "ISNULL(内容,'')As 内容1, "
        wSelect += vbCrLf + "ISnull(判型,'')As 判型1, "
        wSelect += vbCrLf + "ISNULL(巻冊記号,'')AS 巻冊記号1, "
        wSelect += vbCrLf + "ISNULL(付記事項,'')As 付記事項1, "
        wSelect += vbCrLf + "ISNULL(叢書名等かな,'')AS 叢書名等かな1" + vbCrLf
        wSelect += " FROM Bookdata " + vbCrLf

        '検索文字列がある場合。
        If strKensaku <> "" Then
            wSelect += strKensaku + vbCrLf

        End If

        ' Grouping by every selected source column returns each distinct combination once, so
        ' identical Bookdata records show as a single row. A column added to the SELECT list must
        ' also be added here, or SQL Server rejects the query.
        wSelect += "GROUP BY Bookdata.ISBN, Bookdata.書名, Bookdata.書名ふりがな, Bookdata.著者名, Bookdata.著者名ふりがな, Bookdata.出版社, Bookdata.出版年, Bookdata.価格, Bookdata.叢書名等, Bookdata.頁数, Bookdata.分類記号, Bookdata.別置記号, Bookdata.件名, Bookdata.内容, Bookdata.判型, Bookdata.巻冊記号, Bookdata.付記事項, Bookdata.叢書名等かな" + vbCrLf


        tblDate.Rows.Clear()
        If tblDate.Columns.Count = 0 Then
            CreateTable()
        End If

        '該当データなし・エラーのときは下で False にする
        CreateDG_MeiboList_NAC = True
        Try

            ' This search reads through BookDataConnection, while CreateDG_MeiboList_NAC2 uses
            ' BookDataConnection2. The query text of the two methods is otherwise the same.
            sqlcon.ConnectionString = MC.Str.BookDataConnection()


            sqlcom.Connection = sqlcon
            sqlcom.CommandText = wSelect
            ' CommandTimeout is in seconds, so a broad search may run for up to 500 seconds before
            ' it fails into the Catch.
            sqlcom.CommandTimeout = 500
            sqlcon.Open()

            r = sqlcom.ExecuteReader()


            '*** 出力するデータがない時 ***
            If r.HasRows = False Then
                ' Having no rows only sets the result to False. Execution goes on, so the grid is
                ' still rebound and the caption reports 該当データなし.
                CreateDG_MeiboList_NAC = False

            End If

            'Mono の DataGrid は結び付けたままの空の表に行を足すと現在行が動かなくなるので、読み込む間は外す
            Grid_Date.DataSource = Nothing

            ' Values are positional and must follow the column order above. These 18 fill ISBN
            ' through 叢書名等かな and leave 登録番号, TRCMARCNO and 図書記号 null.
            Do While r.Read
                '取得結果をグリッドへ追加する。
                tblDate.Rows.Add(New Object() {r("ISBN1"), r("書名1"), r("書名ふりがな1"), _
                                              r("著者名1"), r("著者名ふりがな1"), r("出版社1"), _
                                              r("出版年"), r("価格"), r("叢書名等1"), r("頁数1"), r("分類記号1"), r("別置記号1"), _
                                              r("件名1"), r("内容1"), r("判型1"), r("巻冊記号1"), r("付記事項1"), r("叢書名等かな1")})
                ' AcceptChanges after each add marks the row Unchanged, so the table holds no
                ' pending additions once loading ends.
                tblDate.AcceptChanges()
            Loop

            ' The grid is rebound before the caption is built, so the CurrentCell read there
            ' belongs to the new rows.
            Grid_Date.DataSource = tblDate
            If tblDate.Rows.Count = 0 Then
                btn_copy.Enabled = False
                Grid_Date.CaptionText = "検索結果 - 該当データなし"
            Else
                btn_copy.Enabled = True
                ' The caption shows the current row and the total. With 1,234 rows and the first
                ' row current, it ends "[ 1 / 1,234 ]"; "#,###" adds the thousands separator.
                Grid_Date.CaptionText = "検索結果　-　[ " & Format(Grid_Date.CurrentCell.RowNumber + 1, "#,###") & " / " & Format(tblDate.Rows.Count, "#,###") & " ]"
                Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
            End If


        Catch ex As Exception
            ' Any exception, whether from opening, running or reading, shows this same message,
            ' and the function returns False.
            MessageBox.Show("NDL-DATAがインストールされていません。", "NDL-DATA検索ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Error)

            If sqlcon IsNot Nothing Then
                '６．接続を閉じる
                sqlcon.Close()
            End If

            ' Exit Function still runs Finally, so Close is called a second time. Close on an
            ' already closed SqlConnection does nothing.
            CreateDG_MeiboList_NAC = False
            Exit Function

        Finally
            If sqlcon IsNot Nothing Then
                '６．接続を閉じる
                sqlcon.Close()
            End If

        End Try

    End Function

    '***********************************************************************************************
    'ProcNAme   :JBA-DATAの検索処理
    '
    'Parameter  :無し
    '
    'Return     :検索
    '***********************************************************************************************
    Private Sub CreateDG_MeiboList_NAC2()

        Dim sqlcon As New SqlConnection
        Dim sqlcom As New SqlCommand
        Dim r As SqlDataReader
        Dim wSelect As String

        Dim strKensaku As String                 '検索条件


        '前回の検索結果のクリア
        tblDate.Rows.Clear()
        ' The same first-call-only column setup as in CreateDG_MeiboList_NAC. Whichever search
        ' runs first on an empty table fixes the shared layout.
        If tblDate.Columns.Count = 0 Then
            tblDate.Columns.Clear()
            '列作成

            tblDate.Columns.Add(New DataColumn("ISBN", GetType(String)))
            tblDate.Columns.Add(New DataColumn("書名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("書名ふりがな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("著者名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("著者名ふりがな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("出版社", GetType(String)))
            tblDate.Columns.Add(New DataColumn("出版年", GetType(Integer)))
            tblDate.Columns.Add(New DataColumn("価格", GetType(Long)))
            tblDate.Columns.Add(New DataColumn("叢書名等", GetType(String)))
            tblDate.Columns.Add(New DataColumn("頁数", GetType(String)))
            tblDate.Columns.Add(New DataColumn("分類記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("別置記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("件名", GetType(String)))
            tblDate.Columns.Add(New DataColumn("内容", GetType(String)))
            tblDate.Columns.Add(New DataColumn("判型", GetType(String)))
            tblDate.Columns.Add(New DataColumn("巻冊記号", GetType(String)))
            tblDate.Columns.Add(New DataColumn("付記事項", GetType(String)))
            tblDate.Columns.Add(New DataColumn("叢書名等かな", GetType(String)))
            tblDate.Columns.Add(New DataColumn("登録番号", GetType(Double)))

            'TRC_MARC
            tblDate.Columns.Add(New DataColumn("TRCMARCNO", GetType(String)))
            tblDate.Columns.Add(New DataColumn("図書記号", GetType(String)))


        End If


        ' The query is built exactly as in CreateDG_MeiboList_NAC. Only the connection and the
        ' handling of results and errors differ.
        strKensaku = CStr(Kensaku())

        wSelect = "SELECT ISNULL(ISBN,'')As ISBN1,"
        wSelect += vbCrLf + "ISNULL(書名,'') AS 書名1, "
        wSelect += vbCrLf + "ISNULL(書名ふりがな,'')AS 書名ふりがな1, "
        wSelect += vbCrLf + "ISNULL(著者名,'')AS 著者名1, "
        wSelect += vbCrLf + "ISNULL(著者名ふりがな,'')As 著者名ふりがな1, "
        wSelect += vbCrLf + "ISNULL(出版社,'')AS 出版社1, "
        wSelect += vbCrLf + "出版年, "
        wSelect += vbCrLf + "価格, "
        wSelect += vbCrLf + "ISNULL(叢書名等,'')AS 叢書名等1, "
        wSelect += vbCrLf + "ISNULL(頁数,'')As 頁数1, "
        wSelect += vbCrLf + "ISNULL(分類記号,'')AS 分類記号1, "
        wSelect += vbCrLf + "ISNULL(別置記号,'')As 別置記号1, "
        wSelect += vbCrLf + "ISNULL(件名,'')AS 件名1, "
        wSelect += vbCrLf + "ISNULL(内容,'')As 内容1, "
        wSelect += vbCrLf + "ISnull(判型,'')As 判型1, "
        wSelect += vbCrLf + "ISNULL(巻冊記号,'')AS 巻冊記号1, "
        wSelect += vbCrLf + "ISNULL(付記事項,'')As 付記事項1, "
        wSelect += vbCrLf + "ISNULL(叢書名等かな,'')AS 叢書名等かな1 " + vbCrLf
        wSelect += " FROM Bookdata " + vbCrLf

        '検索文字列がある場合。
        If strKensaku <> "" Then
            wSelect += strKensaku + vbCrLf
        End If

        wSelect += "GROUP BY Bookdata.ISBN, Bookdata.書名, Bookdata.書名ふりがな, Bookdata.著者名, Bookdata.著者名ふりがな, Bookdata.出版社, Bookdata.出版年, Bookdata.価格, Bookdata.叢書名等, Bookdata.頁数, Bookdata.分類記号, Bookdata.別置記号, Bookdata.件名, Bookdata.内容, Bookdata.判型, Bookdata.巻冊記号, Bookdata.付記事項, Bookdata.叢書名等かな" + vbCrLf


        tblDate.Rows.Clear()
        If tblDate.Columns.Count = 0 Then
            CreateTable()
        End If

        Try

            ' This method reads from BookDataConnection2 instead of BookDataConnection.
            sqlcon.ConnectionString = MC.Str.BookDataConnection2()

            sqlcom.Connection = sqlcon
            sqlcom.CommandText = wSelect
            sqlcom.CommandTimeout = 500
            sqlcon.Open()

            r = sqlcom.ExecuteReader()

            '*** 出力するデータがない時 ***
            If r.HasRows = False Then
                ' No rows shows a message and skips reading. The caption below then reports
                ' 該当データなし because the table was cleared earlier. This method is a Sub, so callers
                ' learn the outcome only from tblDate.Rows.Count.
                MessageBox.Show("該当する書誌データが存在しません。", "該当データなし", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Else
                Do While r.Read

                    ' Values are positional: these 18 fill ISBN through 叢書名等かな and leave 登録番号,
                    ' TRCMARCNO and 図書記号 null.
                    tblDate.Rows.Add(New Object() {r("ISBN1"), r("書名1"), r("書名ふりがな1"), _
                                                  r("著者名1"), r("著者名ふりがな1"), r("出版社1"), _
                                                  r("出版年"), r("価格"), r("叢書名等1"), r("頁数1"), r("分類記号1"), r("別置記号1"), _
                                                  r("件名1"), r("内容1"), r("判型1"), r("巻冊記号1"), r("付記事項1"), r("叢書名等かな1")})
                    ' Each added row is committed at once, so the table carries no pending changes
                    ' after the loop.
                    tblDate.AcceptChanges()
                Loop

            End If

            If tblDate.Rows.Count = 0 Then
                btn_copy.Enabled = False
                Grid_Date.CaptionText = "検索結果 - 該当データなし"
            Else
                btn_copy.Enabled = True
                Grid_Date.CaptionText = "検索結果　-　[ " & Format(Grid_Date.CurrentCell.RowNumber + 1, "#,###") & " / " & Format(tblDate.Rows.Count, "#,###") & " ]"
                Grid_Date.Select(Grid_Date.CurrentCell.RowNumber)
            End If
            Grid_Date.DataSource = tblDate

        Catch ex As Exception
            ' On any exception the source switches to rad_Syosi. Its CheckedChanged handler then
            ' enables the reading and series fields and checks RadioButton1 and RadioButton7. The
            ' Catch does not exit, so Finally closes the connection and the code after the Try
            ' still runs.
            MessageBox.Show("データ件数が多いので、データを抽出できませんでした。", "JBA DATA検索ｴﾗｰ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            rad_Syosi.Checked = True
            If sqlcon IsNot Nothing Then
                '６．接続を閉じる
                sqlcon.Close()
            End If
        Finally
            If sqlcon IsNot Nothing Then
                '６．接続を閉じる
                sqlcon.Close()
            End If
        End Try


        ' This line is reached on every path, including after an error, so focus returns to the
        ' ISBN box whenever this search ends.
        txt_No.Focus()


    End Sub

End Class
