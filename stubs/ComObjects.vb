' 代替：Windows の COM 部品 MSXML2.DOMDocument（XML 文書）と VBScript.RegExp（正規表現）。
' CreateObject("…") は ProgId の合うこのプログラムのクラスを作る。プログラムが遅延バインディングで
' 呼ぶメンバーだけを持ち、中身は System.Xml と System.Text.RegularExpressions に任せる。
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' MSXML2.DOMDocument：LoadXML と DocumentElement
''' </summary>
<ProgId("MSXML2.DOMDocument")>
Public Class DOMDocument

    Private ReadOnly doc As New XmlDocument

    'XML 文字列を読み込む。空や整形式でないものは False
    Public Function LoadXML(ByVal xml As String) As Boolean
        If String.IsNullOrEmpty(xml) Then Return False
        Try
            doc.LoadXml(xml)
            Return True
        Catch ex As XmlException
            Return False
        End Try
    End Function

    Public ReadOnly Property DocumentElement As DOMNode
        Get
            If doc.DocumentElement Is Nothing Then Return Nothing
            Return New DOMNode(doc.DocumentElement)
        End Get
    End Property

End Class

''' <summary>
''' MSXML のノード（要素・属性）：Text と SelectNodes
''' </summary>
Public Class DOMNode

    Private ReadOnly node As XmlNode

    Friend Sub New(ByVal node As XmlNode)
        Me.node = node
    End Sub

    '子孫の文字を続けたもの（属性はその値）
    Public ReadOnly Property Text As String
        Get
            Return node.InnerText
        End Get
    End Property

    ''' <summary>
    ''' 位置指定に合うノードを文書順に返す。MSXML と同じく、接頭辞は名前空間 URI ではなく文書中の
    ''' 接頭辞そのものと突き合わせ、接頭辞のない名前は既定名前空間（接頭辞なし）の要素に当たる。
    ''' 例：dcterms:subject/@rdf:resource → *[name()='dcterms:subject']/@*[name()='rdf:resource']
    ''' 条件の中の '…' の文字列はそのまま残す。
    ''' </summary>
    Public Function SelectNodes(ByVal path As String) As List(Of DOMNode)
        Dim xpath As String = Regex.Replace(path, "'[^']*'|(@?)([^\W\d][\w.\-]*(:[\w.\-]+)?)",
                                            Function(m) If(m.Value.StartsWith("'"), m.Value, m.Groups(1).Value & "*[name()='" & m.Groups(2).Value & "']"))
        Return node.SelectNodes(xpath).Cast(Of XmlNode)().Select(Function(n) New DOMNode(n)).ToList()
    End Function

End Class

''' <summary>
''' VBScript.RegExp：Pattern、Global と Execute
''' </summary>
<ProgId("VBScript.RegExp")>
Public Class RegExp

    Public Property Pattern As String = ""

    'True ならすべての一致、False なら最初の一致だけ
    Public Property [Global] As Boolean

    '一致の一覧（Count と (i)）
    Public Function Execute(ByVal sourceString As String) As List(Of RegExpMatch)
        Dim found As New List(Of RegExpMatch)
        For Each m As Match In Regex.Matches(sourceString, Pattern)
            found.Add(New RegExpMatch(m))
            If Not [Global] Then Exit For
        Next
        Return found
    End Function

End Class

''' <summary>
''' VBScript の一致：SubMatches（括弧ごとの部分一致）
''' </summary>
Public Class RegExpMatch

    Public ReadOnly Property SubMatches As New List(Of String)

    Friend Sub New(ByVal m As Match)
        For i As Integer = 1 To m.Groups.Count - 1
            SubMatches.Add(m.Groups(i).Value)
        Next
    End Sub

End Class
