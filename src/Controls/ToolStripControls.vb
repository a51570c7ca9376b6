' Supplies the two child controls MonthPicker uses: a ComboBox whose dropdown is sized to eight
' items, and MonthsPanel, which lays out the twelve months as a grid of Columns by Rows cells.
' MonthsPanel caches an array of twelve cell rectangles that both painting and hit-testing read.
' It calls CalculateMonthRectangles whenever ShouldCalculateMonthSize finds the cache stale. Cell
' drawing goes to the owning MonthPicker's Renderer, and a mouse-up on a cell writes SelectedMonth
' back to the owner.
Imports System.ComponentModel

Namespace Controls
#Region "MonthPicker"
    Public Class YearComboBox
        Inherits ComboBox
        Private Const MAX_DROPDOWN_ITEMS As Integer = 8
        Public Sub New()
            ' For example, an ItemHeight of 15 gives a 120-pixel dropdown.
            DropDownHeight = ItemHeight * MAX_DROPDOWN_ITEMS
        End Sub

        Protected Overrides Sub OnDropDown(e As EventArgs)
            MyBase.OnDropDown(e)
        End Sub
    End Class

    <ToolboxItem(False)>
    Partial Public Class MonthsPanel
        Inherits PictureBox
        Public Sub New(mp As MonthPicker)
            ' The owner supplies the renderer and month names, and receives the selection.
            Me._MonthPicker = mp
            Me.Columns = 4
        End Sub

        Public ReadOnly Property MonthPicker() As MonthPicker
            Get
                Return Me._MonthPicker
            End Get
        End Property

        Private _MonthPicker As MonthPicker

        Public Property HoveringMonth() As Integer
            Get
                Return Me._HoveringMonth
            End Get
            Set(value As Integer)
                ' -1 means no month is hovered. Repainting only on a change avoids redraws while
                ' the mouse moves within one cell.
                If Me._HoveringMonth <> value Then
                    Me._HoveringMonth = value
                    Me.Invalidate()
                End If
            End Set
        End Property

        Private _HoveringMonth As Integer = -1
        Public Property Columns() As Integer
            Get
                Return Me._Columns
            End Get
            Set(value As Integer)
                ' Values outside 1 to 12 throw. A new count changes the first row's width sum,
                ' which makes ShouldCalculateMonthSize rebuild the cells.
                If value > 0 AndAlso value < 13 Then
                    Me._Columns = value
                    Me.Invalidate()
                Else
                    Throw New ArgumentOutOfRangeException("Columns", "Property Columns must be between 1 and 12.")
                End If
            End Set
        End Property

        Private _Columns As Integer = 4
        Public ReadOnly Property Rows() As Integer
            Get
                ' 12 / Columns is floating-point division rounded up. For example, 5 columns give
                ' 2.4 and so 3 rows, and 4 columns give exactly 3.
                Return CInt(Math.Ceiling(12 / Columns))
            End Get
        End Property

        Protected Overrides Sub OnPaint(pe As PaintEventArgs)
            MyBase.OnPaint(pe)

            If Me.ShouldCalculateMonthSize() Then
                Me.CalculateMonthRectangles()
            End If

            Dim renderer As MonthPickerRenderer = Me.MonthPicker.Renderer

            For monthIndex As Integer = 0 To 11
                Dim monthRectangle As Rectangle = Me._MonthRectangles(monthIndex)
                Dim e As New PaintEventArgs(pe.Graphics, monthRectangle)

                ' The renderer receives the 1-based month number, while the name lookup uses the
                ' 0-based index.
                renderer.OnPaintMonthBackground(e, monthIndex + 1)
                renderer.OnPaintMonthBorder(e, monthIndex + 1)

                renderer.OnPaintMonthText(e, Me.MonthPicker.GetDisplayMonthName(monthIndex), monthIndex + 1)
            Next monthIndex
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Me.HoveringMonth = Me.GetMonthFromPoint(e.Location)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            Me.HoveringMonth = -1
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim monthIndex As Integer = Me.GetMonthFromPoint(e.Location)
            ' -1 (outside every cell) is ignored. Setting SelectedMonth resets the day to 1.
            If monthIndex >= 0 Then
                Me.MonthPicker.SelectedMonth = monthIndex + 1
            End If
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Returns the 0-based index of the first rectangle that contains the point, or -1.
        ''' </summary>
        Private Function GetMonthFromPoint(p As Point) As Integer
            If Me.ShouldCalculateMonthSize() Then
                Me.CalculateMonthRectangles()
            End If

            For monthIndex As Integer = 0 To 11
                If Me._MonthRectangles(monthIndex).Contains(p) Then
                    Return monthIndex
                End If
            Next monthIndex

            Return -1
        End Function

        Private _MonthRectangles() As Rectangle

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            Me.Invalidate()
        End Sub

        Private Function ShouldCalculateMonthSize() As Boolean
            ' The cache is stale when it is missing or does not hold exactly twelve rectangles.
            If Me._MonthRectangles Is Nothing OrElse Me._MonthRectangles.Length <> 12 Then
                Return True
            End If

            Dim width As Integer = 0

            ' This treats the cells as laid out row by row. The widths of the first row (indices 0
            ' to Columns-1) must add up to the panel Width, and the heights of the first column
            ' must add up to Height. For example, with 4 columns the first row is indices 0 to 3
            ' and the first column is indices 0, 4 and 8.
            For columnIndex As Integer = 0 To Me.Columns - 1
                width += Me._MonthRectangles(columnIndex).Width
            Next columnIndex

            If width <> Me.Width Then
                Return True
            End If

            Dim height As Integer = 0

            For rowIndex As Integer = 0 To 11 Step Me.Columns
                height += Me._MonthRectangles(rowIndex).Height
            Next rowIndex

            If height <> Me.Height Then
                Return True
            End If

            Return False
        End Function
    End Class
#End Region
End Namespace
