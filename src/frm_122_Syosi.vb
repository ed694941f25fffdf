' Holds the state for a Windows Forms screen: a constructor that builds the base Form and then
' runs InitializeComponent, a Dispose override that releases the designer's component container,
' and fields for book-record data, SQL Server access objects and the screen's controls. The
' control fields are declared WithEvents, so handlers bound with Handles clauses attach to
' whatever control is assigned to them. The data fields are instance-wide and keep their values
' for the life of the form, so each method sees what earlier calls left in them.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Partial Public Class frm_122_Syosi
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' Base Form construction must finish before InitializeComponent runs, because that call works
    ''' on an already-built form.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed resources are released only when disposing is True, as on an explicit Dispose
        ' call; on a finalizer path the components container is left untouched. The base class is
        ' disposed in either case, and last, so the form's own cleanup runs first.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

#End Region
    ''' <summary>
    ''' Created together with the form instance; because it is WithEvents, its DataTable events can
    ''' be handled with Handles clauses.
    ''' </summary>
    Friend WithEvents tblDate As New System.Data.DataTable

    ''' <summary>
    ''' Each of these arrays is declared with upper bound 11, so it holds 12 elements indexed 0
    ''' through 11.
    ''' </summary>
    Dim ColWeight(11) As Long               ''コントロールのフォントウェイト保存用'
    Dim ColWeight2(11) As Long              ''コントロールのフォントウェイト保存用'
    Dim ColWeight3(11) As Long              ''コントロールのフォントウェイト保存用'
    Dim dNMax As Integer = 25
    '処理データ用定数
    Dim MaxTourokuNo As Double = 0
    Dim MaxID As String = ""        'データベース用
    Dim TK As String = ""
    ''' <summary>
    ''' Field initializers run in declaration order, so dNMax is already 25 here and the array has
    ''' 26 elements, indexes 0 through 25.
    ''' </summary>
    Dim TRCD_DAT(dNMax) As TRCD_TB   'テーブル定義体
    ''' <summary>
    ''' Read once when the form is constructed, so it holds the executable's folder as it was at
    ''' that moment.
    ''' </summary>
    Dim SeverPath As String = Application.StartupPath
    '------------------------------------------
    '　キャプション設定
    '------------------------------------------
    Dim SvrConnection As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source="
    Dim SvrConnection1 As String
    Dim Connection As String
    Dim Conect As String
    Dim frm_12_Ukeire As frm_12_Ukeire = Nothing
    ''' <summary>
    ''' Upper bound 1050 gives 1051 elements, indexes 0 through 1050.
    ''' </summary>
    Dim Nocs_DAT(1050) As Nocs_TB   'テーブル定義体
    Dim txt_Author_Y As String = "" '著者名読み
    Dim txt_Matter As String = "" '何年ぶり用'
    ''' <summary>
    ''' With no As clause and Option Strict Off this field is typed Object, which lets it start as
    ''' DBNull.Value and later hold a number or string; passed as an ADO.NET parameter, DBNull.Value
    ''' is sent as a database NULL.
    ''' </summary>
    Dim txt_Cost = DBNull.Value '定価'
    Dim txt_Page As String = "" 'ページ数
    Dim txt_Size As String = "" '大きさ'
    Dim txt_Content As String = "" '付属資料'
    Dim txt_BookNamea As String = "" '書名'
    Dim txt_Authora As String = "" '著者名'
    Dim txt_Publisha As String = "" '出版社名'
    Dim txt_Bunrui As String = "" '分類'
    Dim txt_Baitai As String = "" '形態'
    ''' <summary>
    ''' Object-typed like txt_Cost, so it can start as DBNull.Value instead of an empty string.
    ''' </summary>
    Dim txt_Year = DBNull.Value '発行年
    Dim txt_Seriesa As String = "" 'シリーズ名'
    Dim txt_BookName_Y As String = "" '書名読み
    Dim txt_Series_Y As String = "" 'シリーズ名読み
    Dim txt_ISBN As String = "" 'ISBN番号
    Dim txt_Chyuki As String = "" '注記事項
    Dim txt_Kigou As String = "" '図書記号
    Dim txt_Kansatu As String = "" '刊次巻次
    Dim txt_Fuki As String = "" '付記事項
    ''' <summary>
    ''' Unlike the surrounding text fields this one is an Integer, so its starting value is 0 rather
    ''' than an empty string.
    ''' </summary>
    Dim txt_hannen As Integer = 0 '版年次

    ''' <summary>
    ''' The connection and command both exist from construction, but nothing here opens the
    ''' connection; a connection string has to be set before Open can succeed.
    ''' </summary>
    Dim oConn As New SqlConnection   'データベースコネクション
    Dim oCommand As New SqlCommand   'データベースコマンド
    ''' <summary>
    ''' Stays Nothing until the result of a command's ExecuteReader is assigned to it.
    ''' </summary>
    Dim oDataReader As SqlDataReader　'データーリーダー
    '-1---------------------------------1---------------------------------2
    '-234567890-123456789-123456789-123456789-123456789-123456789-123456789-
    Dim Row_No As Integer '->indx 行番号
    Dim Column_No As Integer  '->indx 列番号
    Dim Log_Messsage As String  '->indx メッセージ設定用
    Dim Log_Messsage1 As String  '->indx メッセージ設定用
    Dim Log_wMesssage As String  '->indx メッセージ設定用
    Dim Log_wMesssage1 As String  '->indx メッセージ設定用
    ''' <summary>
    ''' These work fields have no As clause, so they are typed Object and hold an empty string until
    ''' screen values are copied into them.
    ''' </summary>
    Dim Text_WK_F1 = "" ''ワーク用 1,0,で画面から取得した項目が入っている
    Dim Text_WK_F2 = "" ''ワーク用 2,0,で画面から取得した項目が入っている
    Dim Text_WK_F3 = "" ''ワーク用 3,0,で画面から取得した項目が入っている
    Dim Text_WK_F4 = "" ''ワーク用 4,0,で画面から取得した項目が入っている
    Dim Text_WK_F5 = "" ''ワーク用 5,0,で画面から取得した項目が入っている
    Dim Text_WK_F6 = "" ''ワーク用 6,0,で画面から取得した項目が入っている
    Dim Text_WK_F7 = "" ''ワーク用 7,0,で画面から取得した項目が入っている
    Dim Text_WK_F8 = "" ''ワーク用 8,0,で画面から取得した項目が入っている
    Dim Text_WK_F9 = "" ''ワーク用 9,0,で画面から取得した項目が入っている
    Dim Text_WK_F10 = "" ''ワーク用 10,0,で画面から取得した項目が入っている
    Dim Text_WK_F11 = "" ''ワーク用 11,0,で画面から取得した項目が入っている
    Dim Text_WK_F12 = "" ''ワーク用 12,0,で画面から取得した項目が入っている
    Dim Text_WK_F13 = "" ''ワーク用 13,0,で画面から取得した項目が入っている
    Dim Text_WK_F14 = "" ''ワーク用 14,0,で画面から取得した項目が入っている
    Dim Text_WK_F15 = "" ''ワーク用 15,0,で画面から取得した項目が入っている
    Dim Text_WK_F16 = "" ''ワーク用 16,0,で画面から取得した項目が入っている
    Dim Text_WK_F20 = "" ''ワーク用 20,0,で画面から取得した項目が入っている
    Dim Text_WK_F21 = "" ''ワーク用 21,0,で画面から取得した項目が入っている
    Dim Text_WK_F30 = "" ''ワーク用 30,0,で画面から取得した項目が入っている
    Dim Text_WK_F31 = "" ''ワーク用 31,0,で画面から取得した項目が入っている
    Dim Text_WK_F32 = "" ''ワーク用 32,0,で画面から取得した項目が入っている
    Dim Text_WK_F40 = "" ''ワーク用 40,0,で画面から取得した項目が入っている
    ''' <summary>
    ''' The only Text_WK field declared As String; its value is the join of the two literals.
    ''' </summary>
    Dim Text_WK_Delimiter As String = "(J\b" & "@a)"
    Dim Text_WK_Kenmei = "" '件名
    Dim Text_WK_GakSyuKnNm = "" '学習項目名
    Dim Text_WK_TrcMarcNo = "" 'フルオ
    Dim Text_WK_BaiTai = "" '媒体
    Dim Text_WK_BunRui = "" '分類
    Dim Text_WK_FukiJiko = "" '付記事項
    Dim Text_WK_HanGata = "" '版型
    Dim Text_WK_Kakaku = "" '価格
    Dim Text_WK_HanNen = "" '版年
    Dim Text_WK_PageSuu = "" 'ページ数
    Dim Text_WK_ShuPanSya = "" '出版者名
    Dim Text_WK_ToshoKigo = "" '図書記号
    Dim Text_WK_KanSatu = "" '刊巻数
    Dim Text_WK_BeTsuOki = "" '別置記号
    Dim Text_WK_RiyoTaiSyo = "" '利用対象
    Dim Text_WK_Syomei = "" '書名
    Dim Text_WK_SyomeiKn = "" '書名かな
    Dim Text_WK_FkSyomei = "" '副書名
    Dim Text_WK_FkSyomeiKn = "" '副書名かな
    Dim Text_WK_Tyosyamei = "" '著者名
    Dim Text_WK_TyosyameiKn = "" '著者名かな
    Dim Text_WK_Sosyomei = "" '総書名
    Dim Text_WK_SosyomeiKn = "" '総書名かな
    Dim Text_WK_Naiyo = "" '内容小見出し
    Dim Text_WK_TyuuKi = "" '注記
    Dim Text_WK_ISBN = "" 'ISBN番号
    Dim Text_WK_UkeireBi = "" '受入日
    Dim Tag_Count As Integer '行数カウント
    Dim No_Flg As Integer
    ''' <summary>
    ''' Starts at 0 for every new form instance.
    ''' </summary>
    Dim ERR_Flg As Integer = 0 '入力チェック用エラーフラグ 0=OK 1=エラー
    Dim UPP_CNT As Integer = 0 'アップデート文の数
    Dim TourokuNocount As Integer = 0 '台帳登録数
    Dim Wright_cnt As Integer = 0 '台帳登録数
    Dim Syomei As String = ""
    Dim SyomeiKana As String = ""
    Dim Series As String = ""
    Dim SeriesKana As String = ""
    Dim Tyosyamei As String = ""
    Dim TyosyameiKana As String = ""
    Dim FkSyomei As String = ""
    Dim FkSyomeiKana As String = ""
    Dim Kenmei As String = ""
    Dim RiyoTaiSyo As String = ""
    Dim TNo As Integer = 0
    ''' <summary>
    ''' No initializer, so it starts at the Integer default of 0.
    ''' </summary>
    Dim intUpdateCount As Integer
    Dim IN_図書記号1 As String
    Dim IN_請求番号1 As String
    Dim TTYPE As Integer = 0 'フルオTマーク判断
    Dim 年_WK As String
    ''' <summary>
    ''' Control references are Nothing until assigned; because they are WithEvents, assigning a new
    ''' control detaches handlers from the previous one and attaches them to the new one.
    ''' </summary>
    Friend WithEvents lbl_No As System.Windows.Forms.Label
    Friend WithEvents txt_No As System.Windows.Forms.TextBox
    Friend WithEvents txt_BookName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_BookName As System.Windows.Forms.Label
    Friend WithEvents txt_YomiBook As System.Windows.Forms.TextBox
    Friend WithEvents lbl_YomiBook As System.Windows.Forms.Label
    Friend WithEvents txt_Author As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Author As System.Windows.Forms.Label
    Friend WithEvents txt_YomiAuthor As System.Windows.Forms.TextBox
    Friend WithEvents lbl_YomiAuthor As System.Windows.Forms.Label
    Friend WithEvents txt_Series As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Series As System.Windows.Forms.Label
    Friend WithEvents lbl_Hansya As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Kensaku As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents btn_copy As System.Windows.Forms.Button
    Friend WithEvents btn_cancel As System.Windows.Forms.Button
    ''' <summary>
    ''' DataGrid is the older Windows Forms grid control, not DataGridView, so its binding and
    ''' styling use the DataGrid members.
    ''' </summary>
    Friend WithEvents Grid_Date As System.Windows.Forms.DataGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rad_Syosi As System.Windows.Forms.RadioButton
    Friend WithEvents rad_TRC As System.Windows.Forms.RadioButton
    Friend WithEvents but_Marc As System.Windows.Forms.Button
    ''' <summary>
    ''' StatusBar is the older Windows Forms status control, not StatusStrip.
    ''' </summary>
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents but_Tooli As System.Windows.Forms.Button
    Friend WithEvents txt_Code As System.Windows.Forms.TextBox
    Friend WithEvents but_CD As System.Windows.Forms.Button
    Friend WithEvents FLG_TOUROKU As System.Windows.Forms.TextBox
    Friend WithEvents rad_JPN As System.Windows.Forms.RadioButton
    Friend WithEvents txt_Publish As System.Windows.Forms.TextBox
    Friend WithEvents rad_TRCUTF8 As System.Windows.Forms.RadioButton
    Friend WithEvents rad_NAC As System.Windows.Forms.RadioButton

End Class
