Namespace Controls
    Partial Public Class MonthsPanel
        ''' <summary>
        ''' Lays the 12 months out left to right in Columns x Rows cells that share the panel's
        ''' width and height exactly.
        ''' </summary>
        Private Sub CalculateMonthRectangles()
            ReDim Me._MonthRectangles(11)
            For i As Integer = 0 To 11
                Dim c As Integer = i Mod Columns, r As Integer = i \ Columns
                Dim x As Integer = c * Width \ Columns, y As Integer = r * Height \ Rows
                Me._MonthRectangles(i) = New Rectangle(x, y, (c + 1) * Width \ Columns - x, (r + 1) * Height \ Rows - y)
            Next
        End Sub
    End Class
End Namespace
