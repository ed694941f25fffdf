Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' テスト用：モーダルなメッセージボックスやダイアログをタイマーから閉じ、その文言を記録する
''' </summary>
Public Module UiHelper

    ''' <summary>
    ''' 表示中のメッセージボックス（Form）の文言を集め、answers の順にボタンを押して閉じる。
    ''' answers が尽きたら OK/Yes 相当（既定ボタン）で閉じる。
    ''' </summary>
    Public Class MessageBoxAnswerer
        Implements IDisposable

        Public ReadOnly Texts As New List(Of String)
        Private ReadOnly answers As Queue(Of DialogResult)
        Private WithEvents tmr As New System.Windows.Forms.Timer With {.Interval = 200}

        Public Sub New(ParamArray answerList() As DialogResult)
            answers = New Queue(Of DialogResult)(answerList)
            tmr.Start()
        End Sub

        Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                    Texts.Add(MessageBoxText(f))
                    Dim answer As DialogResult = If(answers.Count > 0, answers.Dequeue(), DialogResult.OK)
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
        Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If fi IsNot Nothing Then Return CStr(fi.GetValue(f))
        Return f.Text
    End Function

    ''' <summary>
    ''' メッセージループを回しながら条件を待つ
    ''' </summary>
    Public Function WaitFor(cond As Func(Of Boolean), Optional timeoutMs As Integer = 10000) As Boolean
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do Until cond()
            If sw.ElapsedMilliseconds > timeoutMs Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

End Module
