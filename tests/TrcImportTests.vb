Imports System.Reflection

''' <summary>
''' ＴＲＣデータ取込み（書誌データ検索画面の MarcData ボタン → TRC_INSERT3）
''' </summary>
Public Class TrcImportTests
    Implements IDisposable

    '一覧で確かめる列
    Private Shared ReadOnly 確認列 As String() = {"ISBN", "書名", "書名ふりがな", "著者名", "著者名ふりがな", "出版社", "出版年", "価格", "叢書名等", "件名", "学習件名", "利用対象"}

    'tests/data/trc_sjis.dat と trc_utf8.dat（同じ３件）を取り込んだ一覧
    Private Shared ReadOnly サンプルの行 As String() = {
        "9784909999016|こぐまのピクニック|ｺｸﾞﾏ ﾉ ﾋﾟｸﾆｯｸ|山田 花子 川上 一郎|ﾔﾏﾀﾞﾊﾅｺ ｶﾜｶﾐｲﾁﾛｳ|こぐま書房|2019|1200|こぐまのえほん|くま ピクニック|こくご``コクゴ`` 全ﾍﾟｰｼﾞ`` せいかつ``セイカツ`` 12/15ﾍﾟｰｼﾞ``|幼児 小学低学年",
        "4909999027|ほしのよるのおはなし|ﾎｼ ﾉ ﾖﾙ ﾉ ｵﾊﾅｼ|佐藤 次郎|ｻﾄｳｼﾞﾛｳ|ほしぞら販売|2018|980||星|りか``リカ`` ``|小学中学年 小学高学年",
        "9784909999030|みずうみのさかなたち|ﾐｽﾞｳﾐ ﾉ ｻｶﾅﾀﾁ|鈴木 三郎|ｽｽﾞｷｻﾌﾞﾛｳ|みずうみ社|2020|1500|しぜんのなかま|淡水魚|りか``リカ`` 20-25ﾍﾟｰｼﾞ``|小学高学年 中学"}

    ''' <summary>
    ''' xUnit creates a new instance for each test and disposes it afterwards, so every test both
    ''' starts and ends with the TRC database removed.
    ''' </summary>
    Public Sub New()
        TrcDBを作り直す()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TrcDBを作り直す()
    End Sub

    '取込みで Trcd が入れ替わるので、次に開くとき同梱のスクリプトから作り直させる
    Private Shared Sub TrcDBを作り直す()
        ' File.Delete raises no exception when the file is already gone, so both the constructor
        ' and Dispose can call this.
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "BOOKDATA", "TrcDB.mdb"))
    End Sub

    '受入画面の書誌検索から書誌データ検索を開き、取込み元を選んでから act を実行する
    Private Sub WithTrcSearch(ByVal 取込み元 As String, ByVal act As Action(Of frm_122_Syosi))
        Dim ukeire = ShowIntake()
        Try
            WithDialog(Of frm_122_Syosi)(Sub() ukeire.btn_Syosi.PerformClick(),
                Sub(dlg)
                    ' Any value other than "rad_TRCUTF8" selects the Shift_JIS TRC source.
                    If 取込み元 = "rad_TRCUTF8" Then dlg.rad_TRCUTF8.PerformClick() Else dlg.rad_TRC.PerformClick()
                    act(dlg)
                End Sub)
        Finally
            ukeire.Dispose()
        End Try
    End Sub

    'MarcData ボタンを押し、ファイルを開くダイアログに答える（ファイル名 Nothing はキャンセル）。表示されたメッセージを返す
    Private Function 取り込む(ByVal dlg As frm_122_Syosi, ByVal ファイル名 As String) As String()
        ' Nothing is passed on so that FileDialogAnswerer presses Cancel; otherwise the file is
        ' taken from the data folder beside the test assembly.
        Dim パス As String = If(ファイル名 Is Nothing, Nothing, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", ファイル名))
        ' Both answerers are created before the click, so their timers are already running when
        ' the modal dialogs appear. They are disposed afterwards so they act on nothing later.
        Using answerer As New FileDialogAnswerer(パス), msg As New MessageBoxAnswerer()
            dlg.but_Marc.PerformClick()
            ' Messages come back in the order shown, and a cancelled import returns an empty
            ' array.
            Return msg.Texts.ToArray()
        End Using
    End Function

    Private Function 一覧(ByVal dlg As frm_122_Syosi, ByVal 列 As String()) As String()
        ' Each row becomes its chosen columns joined by "|". Convert.ToString turns DBNull into an
        ' empty string, which is why a missing value shows as an empty slot, as in "980||星".
        Return dlg.tblDate.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", 列.Select(Function(c) Convert.ToString(r(c))))).ToArray()
    End Function

    'TRC SJIS で Shift_JIS のファイル、TRC UTF8 で UTF-8 のファイルを取り込むと、３件が読める日本語で一覧される
    <Theory>
    <InlineData("rad_TRC", "trc_sjis.dat")>
    <InlineData("rad_TRCUTF8", "trc_utf8.dat")>
    Public Sub MarcData_ImportsEachRecordOfTheFile(ByVal 取込み元 As String, ByVal ファイル名 As String)
        WithTrcSearch(取込み元,
            Sub(dlg)
                Dim メッセージ = 取り込む(dlg, ファイル名)

                ' A successful import shows exactly one completion message.
                Assert.Equal({"TRCDデータ取込みを終了しました。"}, メッセージ)
                ' Both encodings must give the same three rows, so the Shift_JIS and UTF-8 files
                ' decode to identical text.
                Assert.Equal(サンプルの行, 一覧(dlg, 確認列))
                Assert.True(dlg.btn_copy.Enabled)
            End Sub)
    End Sub

    '１行目がＴＲＣの見出しでないファイルはメッセージだけで何も変えず、キャンセルでは何も取り込まず何も表示しない
    <Theory>
    <InlineData("trc_badheader.dat", "ＴＲＣのファイル形式ではありません。")>
    <InlineData(Nothing, Nothing)>
    Public Sub MarcData_WrongFileOrCancel_LeavesTrcdAsItWas(ByVal ファイル名 As String, ByVal 表示 As String)
        WithTrcSearch("rad_TRC",
            Sub(dlg)
                ' This is the table listed when the source was selected, before any import.
                Dim 前 = 一覧(dlg, 確認列)

                Dim メッセージ = 取り込む(dlg, ファイル名)
                ' Clicking the source again reloads the table, so the comparison shows what is
                ' stored now.
                dlg.rad_TRC.PerformClick()

                ' A bad header gives one message and Cancel gives none.
                Assert.Equal(If(表示 Is Nothing, New String() {}, {表示}), メッセージ)
                ' A non-empty starting list means the equality check could detect a table that was
                ' emptied.
                Assert.NotEmpty(前)
                Assert.Equal(前, 一覧(dlg, 確認列))
            End Sub)
    End Sub

    '価格は数字にできないとき・「\」が２つ以上のとき捨てる、優先タグ（>）は同じグループの中だけで選ぶ、
    '表にない利用対象コードはそのまま残る
    <Fact>
    Public Sub MarcData_PriceSkippedPublisherPerGroupUnknownUserCodeKept()
        WithTrcSearch("rad_TRC",
            Sub(dlg)
                取り込む(dlg, "trc_rules.dat")

                ' The first record keeps one publisher from each group joined by a space, an empty
                ' price, and the unknown code X after the known target. The second keeps one
                ' publisher and also has no price.
                Assert.Equal({"ねだんみてい|あさひ書房 ゆうひ販売||小学低学年 X",
                              "ねだんふめい|あさひ書房||一般"}, 一覧(dlg, {"書名", "出版社", "価格", "利用対象"}))
            End Sub)
    End Sub

    'HD の形式：データは 12 文字目から行末の 1 文字前まで、11 文字以下の短い行は空の値。
    '図書記号項目が資料名2 でも、書名ふりがなが 1 文字の書誌はそのまま登録される
    <Theory>
    <InlineData("資料名1")>
    <InlineData("資料名2")>
    Public Sub MarcData_HdLayoutWithAShortLineAndAOneCharacterReading(ByVal 図書記号項目 As String)
        ' The setting is changed in the school database before the screen opens, and Finally
        ' restores it to 資料名1.
        ExecuteOnSchoolDb("UPDATE Ｔ＿基本情報 SET 図書記号項目 = @p0", 図書記号項目)
        Try
            WithTrcSearch("rad_TRC",
                Sub(dlg)
                    Dim メッセージ = 取り込む(dlg, "trc_hd.dat")

                    Assert.Equal({"TRCDデータ取込みを終了しました。"}, メッセージ)
                    ' Under both settings, the one-character reading is stored as it is.
                    Assert.Equal({"ねこのほん|ﾈ"}, 一覧(dlg, {"書名", "書名ふりがな"}))
                End Sub)
        Finally
            ExecuteOnSchoolDb("UPDATE Ｔ＿基本情報 SET 図書記号項目 = @p0", "資料名1")
        End Try
    End Sub

    ''' <summary>
    ''' 表示中のファイルを開くダイアログ（Mono の FileDialog）にファイル名を入れて「開く」を押す。
    ''' ファイル名が Nothing なら「キャンセル」を押す。
    ''' </summary>
    Private Class FileDialogAnswerer
        Implements IDisposable

        Private ReadOnly strFile As String
        ''' <summary>
        ''' The timer ticks on the UI thread, so it still fires while the modal file dialog runs its
        ''' own message loop.
        ''' </summary>
        Private WithEvents tmr As New Timer With {.Interval = 200}

        Public Sub New(ByVal file As String)
            strFile = file
            tmr.Start()
        End Sub

        Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                ' Mono shows the file dialog through an internal form type named DialogForm, whose
                ' private owner field points back to the FileDialog that holds the controls.
                If f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                    Dim dlg As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                    If strFile Is Nothing Then
                        CType(Field(dlg, "cancelButton"), Button).PerformClick()
                    Else
                        ' The combo text is filled and the open button pressed, the same path as
                        ' typing a name and clicking Open.
                        CType(Field(dlg, "fileNameComboBox"), ComboBox).Text = strFile
                        CType(Field(dlg, "openSaveButton"), Button).PerformClick()
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' The fields are private to the FileDialog base class, so they are looked up there rather
        ''' than on the subclass.
        ''' </summary>
        Private Shared Function Field(ByVal dlg As Object, ByVal name As String) As Object
            Return GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the timer keeps later dialogs from being answered once the import is done.
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

End Class
