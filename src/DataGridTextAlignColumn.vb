''' <summary>
''' セル内の文字を TextAlign で描画するテキスト列（ヘッダーは Alignment のまま）
''' </summary>
Public Class DataGridTextAlignColumn
    Inherits DataGridTextBoxColumn

    'セル内のTEXTアラインメント
    Public Property TextAlign As HorizontalAlignment = HorizontalAlignment.Left

    ''' <summary>
    ''' Paint replaces the base cell drawing. It clears the cell with the back brush, then draws the
    ''' value on one vertically centred line, placed horizontally by TextAlign.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer,
                                  ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim objValue As Object = GetColumnValueAtRow(source, rowNum)
        Dim strText As String

        ' Nothing and DBNull both show NullText, the column's text for empty cells.
        If objValue Is Nothing OrElse objValue Is DBNull.Value Then
            strText = NullText
        Else
            strText = objValue.ToString()
        End If

        g.FillRectangle(backBrush, bounds)
        Using sf As New StringFormat()
            ' Right maps to Far and Center to Center. Left, and any other value, maps to Near.
            Select Case TextAlign
                Case HorizontalAlignment.Right
                    sf.Alignment = StringAlignment.Far
                Case HorizontalAlignment.Center
                    sf.Alignment = StringAlignment.Center
                Case Else
                    sf.Alignment = StringAlignment.Near
            End Select
            sf.LineAlignment = StringAlignment.Center
            ' NoWrap keeps long values on one line, and the drawn text is clipped to the cell
            ' bounds.
            sf.FormatFlags = StringFormatFlags.NoWrap
            ' The text uses the owning grid's font.
            g.DrawString(strText, DataGridTableStyle.DataGrid.Font, foreBrush, bounds, sf)
        End Using
    End Sub

End Class
