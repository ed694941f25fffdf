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
        "9784909999016|こぐまのピクニック|ｺｸﾞﾏ ﾉ ﾋﾟｸﾆｯｸ|山田 花子 川上 一郎|ﾔﾏﾀﾞﾊﾅｺ ｶﾜｶﾐｲﾁﾛｳ|こぐま書房|2019|1200|こぐまのえほん|くま ピクニック|こくご`` 全ﾍﾟｰｼﾞ`` せいかつ`` 12/15ﾍﾟｰｼﾞ``|幼児 小学低学年",
        "4909999027|ほしのよるのおはなし|ﾎｼ ﾉ ﾖﾙ ﾉ ｵﾊﾅｼ|佐藤 次郎|ｻﾄｳｼﾞﾛｳ|ほしぞら販売|2018|980||星|りか`` ``|小学中学年 小学高学年",
        "9784909999030|みずうみのさかなたち|ﾐｽﾞｳﾐ ﾉ ｻｶﾅﾀﾁ|鈴木 三郎|ｽｽﾞｷｻﾌﾞﾛｳ|みずうみ社|2020|1500|しぜんのなかま|淡水魚|りか`` 20-25ﾍﾟｰｼﾞ``|小学中学年 中学"}

    Private frm As frm_122_Syosi

    Public Sub New()
        TrcDBを作り直す()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If frm IsNot Nothing Then frm.Dispose()
        If frm_12_Ukeire.frm_12_Ukeire_Instance IsNot Nothing Then frm_12_Ukeire.frm_12_Ukeire_Instance.Dispose()
        TrcDBを作り直す()
    End Sub

    '取込みで Trcd が入れ替わるので、次に開くとき同梱のスクリプトから作り直させる
    Private Shared Sub TrcDBを作り直す()
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "BOOKDATA", "TrcDB.mdb"))
    End Sub

    '受入画面を表示してから書誌データ検索を開き、取込み元を選ぶ
    Private Sub 書誌データ検索を開く(ByVal 取込み元 As String)
        frm_12_Ukeire.frm_12_Ukeire_Instance = New frm_12_Ukeire()
        frm_12_Ukeire.frm_12_Ukeire_Instance.Show()
        frm = New frm_122_Syosi()
        frm.Show()
        If 取込み元 = "rad_TRCUTF8" Then
            frm.rad_TRCUTF8.PerformClick()
        Else
            frm.rad_TRC.PerformClick()
        End If
    End Sub

    'MarcData ボタンを押し、ファイルを開くダイアログに答える（ファイル名 Nothing はキャンセル）。表示されたメッセージを返す
    Private Function 取り込む(ByVal ファイル名 As String) As List(Of String)
        Dim パス As String = If(ファイル名 Is Nothing, Nothing, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", ファイル名))
        Using dlg As New FileDialogAnswerer(パス), msg As New MessageBoxAnswerer()
            frm.but_Marc.PerformClick()
            Return msg.Texts
        End Using
    End Function

    Private Function 一覧(ByVal 列 As String()) As String()
        Return frm.tblDate.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", 列.Select(Function(c) Convert.ToString(r(c))))).ToArray()
    End Function

    'TRC SJIS で Shift_JIS のファイル、TRC UTF8 で UTF-8 のファイルを取り込むと、３件が読める日本語で一覧される
    <Theory>
    <InlineData("rad_TRC", "trc_sjis.dat")>
    <InlineData("rad_TRCUTF8", "trc_utf8.dat")>
    Public Sub MarcData_ImportsEachRecordOfTheFile(ByVal 取込み元 As String, ByVal ファイル名 As String)
        書誌データ検索を開く(取込み元)

        Dim メッセージ = 取り込む(ファイル名)

        Assert.Equal({"TRCDデータ取込みを終了しました。"}, メッセージ)
        Assert.Equal(サンプルの行, 一覧(確認列))
        Assert.True(frm.btn_copy.Enabled)
    End Sub

    '１行目がＴＲＣの見出しでないファイルはメッセージだけで何も変えず、キャンセルでは何も取り込まない
    <Theory>
    <InlineData("trc_badheader.dat", "ＴＲＣのファイル形式ではありません。")>
    <InlineData(Nothing, "TRCDデータ取込みを終了しました。")>
    Public Sub MarcData_WrongFileOrCancel_LeavesTrcdAsItWas(ByVal ファイル名 As String, ByVal 表示 As String)
        書誌データ検索を開く("rad_TRC")
        Dim 前 = 一覧(確認列)

        Dim メッセージ = 取り込む(ファイル名)
        frm.rad_TRC.PerformClick()

        Assert.Equal({表示}, メッセージ)
        Assert.NotEmpty(前)
        Assert.Equal(前, 一覧(確認列))
    End Sub

    '価格は数字にできないとき・「\」が２つ以上のとき捨てる、優先タグ（>）は同じグループの中だけで選ぶ、
    '表にない利用対象コードはそのまま残る
    <Fact>
    Public Sub MarcData_PriceSkippedPublisherPerGroupUnknownUserCodeKept()
        書誌データ検索を開く("rad_TRC")

        取り込む("trc_rules.dat")

        Assert.Equal({"ねだんみてい|あさひ書房 ゆうひ販売||小学低学年 X",
                      "ねだんふめい|あさひ書房||一般"}, 一覧({"書名", "出版社", "価格", "利用対象"}))
    End Sub

    ''' <summary>
    ''' 表示中のファイルを開くダイアログ（Mono の FileDialog）にファイル名を入れて「開く」を押す。
    ''' ファイル名が Nothing なら「キャンセル」を押す。
    ''' </summary>
    Private Class FileDialogAnswerer
        Implements IDisposable

        Private ReadOnly strFile As String
        Private WithEvents tmr As New Timer With {.Interval = 200}

        Public Sub New(ByVal file As String)
            strFile = file
            tmr.Start()
        End Sub

        Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                    Dim dlg As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                    If strFile Is Nothing Then
                        CType(Field(dlg, "cancelButton"), Button).PerformClick()
                    Else
                        CType(Field(dlg, "fileNameComboBox"), ComboBox).Text = strFile
                        CType(Field(dlg, "openSaveButton"), Button).PerformClick()
                    End If
                End If
            Next
        End Sub

        Private Shared Function Field(ByVal dlg As Object, ByVal name As String) As Object
            Return GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

End Class
