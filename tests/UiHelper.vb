Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト用：モーダルなメッセージボックスやダイアログをタイマーから閉じ、その文言を記録する。受入画面と、そこから開く画面を動かす
''' </summary>
Public Module UiHelper

    ''' <summary>
    ''' 表示中のメッセージボックス（Form）の文言を集め、answers の順にボタンを押して閉じる。
    ''' answers が尽きたら OK/Yes 相当（既定ボタン）で閉じる。
    ''' </summary>
    Public Class MessageBoxAnswerer
        Implements IDisposable

        ''' <summary>
        ''' Texts keeps every message in the order shown, across all boxes handled while this
        ''' answerer exists.
        ''' </summary>
        Public ReadOnly Texts As New List(Of String)
        Private ReadOnly answers As Queue(Of DialogResult)
        Private WithEvents tmr As New System.Windows.Forms.Timer With {.Interval = 200}

        Public Sub New(ParamArray answerList() As DialogResult)
            ' Answers are used one per box, in order; once they run out, each box gets OK.
            answers = New Queue(Of DialogResult)(answerList)
            tmr.Start()
        End Sub

        Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
            ' The open forms are copied to a list first because closing a form changes
            ' Application.OpenForms during the loop.
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                ' The match is by type name because MessageBoxForm is internal to Mono; all boxes
                ' visible in one tick are answered in that tick.
                If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                    Texts.Add(MessageBoxText(f))
                    Dim answer As DialogResult = If(answers.Count > 0, answers.Dequeue(), DialogResult.OK)
                    ' DialogResult is set before Close so that MessageBox.Show returns this
                    ' answer.
                    f.DialogResult = answer
                    f.Close()
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

    'Mono の MessageBoxForm から本文を読む
    Public Function MessageBoxText(f As Form) As String
        ' msgbox_text is a private field of Mono's form; when it is not found, the form's title
        ' text is returned.
        Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fi IsNot Nothing Then Return CStr(fi.GetValue(f))
        Return f.Text
    End Function

    ''' <summary>
    ''' メッセージループを回しながら条件を待つ
    ''' </summary>
    Public Function WaitFor(cond As Func(Of Boolean), Optional timeoutMs As Integer = 10000) As Boolean
        Dim sw = Diagnostics.Stopwatch.StartNew()
        ' DoEvents keeps timers and painting running during the wait, and the 20 ms sleep stops
        ' the loop from spinning. Once the timeout passes it returns False rather than throwing.
        Do Until cond()
            If sw.ElapsedMilliseconds > timeoutMs Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    '受入画面を表示する（表示中の受入画面として共有される）
    Public Function ShowIntake() As frm_12_Ukeire
        Dim ukeire As New frm_12_Ukeire
        ukeire.Show()
        ' One DoEvents lets the form finish loading before its buttons are clicked.
        Application.DoEvents()
        Return ukeire
    End Function

    ''' <summary>
    ''' open でモーダル画面を開き、表示中に act を実行する（act の後も開いていれば閉じる）。
    ''' act の中の失敗は画面が閉じてから投げ直す。
    ''' </summary>
    Public Sub WithDialog(Of T As Form)(open As Action, act As Action(Of T))
        Dim failure As Exception = Nothing
        Dim seen As Boolean = False
        ' The timer must start before open because open blocks in ShowDialog until the dialog
        ' closes; the ticks run inside that modal loop.
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                 ' Polling continues every 200 ms until a visible T appears.
                                 If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                 ' The timer is stopped before act, so act, which may open further
                                 ' dialogs, cannot re-enter this handler.
                                 tmr.Stop()
                                 seen = True
                                 Try
                                     act(dlg)
                                 Catch ex As Exception
                                     ' An exception thrown in the tick would escape into the modal
                                     ' message loop, so it is stored and rethrown after open
                                     ' returns.
                                     failure = ex
                                 End Try
                                 ' Closing the dialog ends ShowDialog so that open returns; if act
                                 ' already closed it, nothing more is done.
                                 If Not dlg.IsDisposed AndAlso dlg.Visible Then dlg.Close()
                             End Sub
        tmr.Start()
        open()
        tmr.Dispose()
        ' This fails when open never showed a visible T.
        Assert.True(seen)
        If failure IsNot Nothing Then Throw New Exception("画面での確認に失敗", failure)
    End Sub

    ''' <summary>
    ''' メインデータベース（プログラムの SqlClient の代替で開く）で、値をパラメータ @p0, @p1, … にして SQL を実行する。
    ''' テストの準備と後始末に使う
    ''' </summary>
    Public Sub ExecuteOnSchoolDb(ByVal sql As String, ByVal ParamArray values() As Object)
        ' SqlConnection and SqlCommand are taken by name from the program's own assembly, so the
        ' tests use the same types as the program. Their members are called late-bound through
        ' Object.
        Dim asm = GetType(ClsDbs).Assembly
        Dim cn As Object = Activator.CreateInstance(asm.GetType("System.Data.SqlClient.SqlConnection"))
        Dim cm As Object = Activator.CreateInstance(asm.GetType("System.Data.SqlClient.SqlCommand"))
        cn.ConnectionString = MC.Str.GetServerConnection()
        cm.Connection = cn
        cm.CommandText = sql
        For i As Integer = 0 To values.Length - 1
            ' Values become @p0, @p1 and so on in the order given.
            cm.Parameters.AddWithValue("@p" & i, values(i))
        Next
        cn.Open()
        Try
            cm.ExecuteNonQuery()
        Finally
            cn.Close()
        End Try
    End Sub

    '検索結果の書名（並べ替えて | でつなぐ）
    Public Function Titles(dlg As frm_122_Syosi) As String
        ' Ordinal sorting gives a culture-independent order, so expected strings list titles in
        ' code-point order.
        Return String.Join("|", dlg.tblDate.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("書名"))).OrderBy(Function(s) s, StringComparer.Ordinal))
    End Function

    '検索結果でその書名の行番号
    Public Function RowOf(dlg As frm_122_Syosi, title As String) As Integer
        ' First throws when no row has that title.
        Return dlg.tblDate.Rows.IndexOf(dlg.tblDate.Rows.Cast(Of DataRow)().First(Function(r) CStr(r("書名")) = title))
    End Function

End Module
