'******************************************************************************
' 代替（スタンドイン）：Windows の Microsoft.VisualBasic のファイル番号関数
'   FreeFile / FileOpen / LineInput / EOF / FileClose
' Windows ではシステムの ANSI コードページ（日本語版 Windows では 932）で読むが、
' Mono の VB ランタイムは常に UTF-8 で読むため、日本語の行が化ける。
' 同じ名前の関数をプロジェクトの名前空間に置き（Microsoft.VisualBasic より先に見つかる）、
' コードページ 932 で読む。コードが使っている入力（OpenMode.Input）だけを持つ。
'******************************************************************************
Public Module mdlFileSystem932

    'ファイル番号ごとの読込ストリーム
    Private ReadOnly 開いているファイル As New Dictionary(Of Integer, IO.StreamReader)

    '使われていない最小のファイル番号
    Public Function FreeFile() As Integer
        ' Unlike the library FreeFile, which stops at 255 numbers, this stub has no upper limit.
        Dim intNo As Integer = 1
        Do While 開いているファイル.ContainsKey(intNo)
            intNo += 1
        Loop
        Return intNo
    End Function

    '入力用に開く（コードページ 932）
    Public Sub FileOpen(ByVal FileNumber As Integer, ByVal FileName As String, ByVal Mode As OpenMode,
                        Optional ByVal Access As OpenAccess = OpenAccess.Default,
                        Optional ByVal Share As OpenShare = OpenShare.Default)
        開いているファイル.Add(FileNumber, New IO.StreamReader(FileName, System.Text.Encoding.GetEncoding(932), False))
    End Sub

    '１行読む（行末の CR/LF は含まない）。終わりを過ぎて読むとエラー
    Public Function LineInput(ByVal FileNumber As Integer) As String
        Dim strLine As String = 開いているファイル(FileNumber).ReadLine()
        If strLine Is Nothing Then
            Throw New IO.EndOfStreamException("Input past end of file.")
        End If
        Return strLine
    End Function

    'ファイルの終わりか
    Public Function EOF(ByVal FileNumber As Integer) As Boolean
        Return 開いているファイル(FileNumber).Peek() = -1
    End Function

    '閉じる（開いていない番号は何もしない）
    Public Sub FileClose(ByVal FileNumber As Integer)
        If 開いているファイル.ContainsKey(FileNumber) Then
            開いているファイル(FileNumber).Dispose()
            開いているファイル.Remove(FileNumber)
        End If
    End Sub

End Module
