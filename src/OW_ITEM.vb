' Draws a custom Label that serves as one entry in a list of clickable items, painting its own
' text, an optional scaled icon on a coloured strip, an optional bottom rule and an optional red
' count. Hovering and clicking swap the background and text colours, while a click also clears the
' selection on one sibling item. Sibling items are found by walking up two parents and reading the
' second control of each sibling Panel. Most layout setters call Refresh so changes repaint at
' once.
Imports System.Drawing.Imaging

Public Class OW_ITEM
    Inherits Label
    Private IsEnter As Boolean
    Public IsSelected As Boolean
    ''' <summary>
    ''' The base Label painting is not called, so the text shown is only what this method draws at
    ''' TEXT_LOCATION.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        Dim _s As New StringFormat()
        _s.Alignment = StringAlignment.Near
        Using b As New SolidBrush(If(IsEnter Or IsSelected, _ForeColor_Seleted, ForeColor))
            pe.Graphics.DrawString(Text, Font, b, _TEXT_LOCATION, _s)
        End Using
        _s.Dispose()
        If Not IsNothing(Image) Then
            Using b As New SolidBrush(Color.FromArgb(&HB0, &H2C, &H20)), img = GET_IMG()
                ' The strip spans the icon plus equal margins, e.g. IMG_SIZE width 24 with
                ' IMG_LOCATION.X 8 gives a 40-pixel strip.
                pe.Graphics.FillRectangle(b, 0, 0, _IMG_SIZE.Width + IMG_LOCATION.X * 2D, Height)
                pe.Graphics.DrawImage(img, _IMG_LOCATION)
            End Using
        End If
        If _BOTTOM_BORDER = True Then
            Dim p As New Pen(Color.FromArgb(&HB4, &HDE, &HDE, &HDE), 2)
            pe.Graphics.DrawLine(p, 0, Height - 2, Width, Height - 2)
            p.Dispose()
        End If
        If _REM_COUNT > 0 Then
            Dim s As New StringFormat()
            s.Alignment = StringAlignment.Far
            ' The count is right-aligned inside a rectangle ending 20 pixels short of the right
            ' edge, in a bold font 2 points larger.
            Dim r As New Rectangle(0, _TEXT_LOCATION.Y - 2, Width - 20, Height)
            Using f As New Font(Font.FontFamily, Font.Size + 2, FontStyle.Bold)
                pe.Graphics.DrawString(_REM_COUNT.ToString("N0"), f, Brushes.Red, r, s)
            End Using
            s.Dispose()
        End If
    End Sub
    Private _IMG_SIZE As Size
    Property IMG_SIZE As Size
        Get
            Return _IMG_SIZE
        End Get
        Set(value As Size)
            _IMG_SIZE = value
            Refresh()
        End Set
    End Property
    Private _IMG_LOCATION As Point
    Public Property IMG_LOCATION As Point
        Get
            Return _IMG_LOCATION
        End Get
        Set(value As Point)
            _IMG_LOCATION = value
            Refresh()
        End Set
    End Property
    Private _TEXT_LOCATION As Point
    Public Property TEXT_LOCATION As Point
        Get
            Return _TEXT_LOCATION
        End Get
        Set(value As Point)
            _TEXT_LOCATION = value
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Returns a new bitmap of IMG_SIZE holding the Image scaled, drawn one pixel larger than the
    ''' target; OnPaint disposes it.
    ''' </summary>
    Private Function GET_IMG() As Bitmap
        Dim bp As New Bitmap(Image)
        Dim cp As New Bitmap(_IMG_SIZE.Width, _IMG_SIZE.Height)
        Dim p As Graphics = Graphics.FromImage(cp)
        p.DrawImage(bp, 0, 0, cp.Width + 1, cp.Height + 1)
        p.Dispose() : bp.Dispose()
        Return cp
    End Function
    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        IsEnter = True
        BackColor = _Selected_BackColor
        Refresh()
    End Sub
    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)
        IsSelected = True
        BackColor = _Selected_BackColor
        Refresh()
        ' This runs after this item is marked selected, so only siblings are reset.
        Clear_Selected()

    End Sub
    Private Sub Clear_Selected()
        Try
            ' Assumes this item sits at index 1 of a Panel whose siblings are all Panels; any
            ' other layout throws and the catch skips the reset.
            Dim _p As List(Of Panel) = Parent.Parent.Controls.Cast(Of Panel).Where(Function(r) r IsNot Parent).ToList
            ' FirstOrDefault means at most one other selected item is cleared per click.
            Dim _s As Panel = _p.Where(Function(r) TryCast(r.Controls(1), OW_ITEM).IsSelected).FirstOrDefault
            If Not IsNothing(_s) Then
                Dim _ow As OW_ITEM = DirectCast(_s.Controls(1), OW_ITEM)
                _ow.IsSelected = False
                _ow.IsEnter = False
                _ow.BackColor = Color.White
                _ow.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        IsEnter = False
        ' A selected item keeps its highlight background when the pointer leaves.
        If Not IsSelected Then
            BackColor = Color.White
            Refresh()
        End If
    End Sub
    Private _ForeColor_Seleted As Color
    Public Property ForeColor_Seleted As Color
        Get
            Return _ForeColor_Seleted
        End Get
        Set(value As Color)
            ' This setter does not repaint, so the new colour appears on the next redraw.
            _ForeColor_Seleted = value
        End Set
    End Property
    Public Property Selected_BackColor As Color
    Private _REM_COUNT As Integer
    ''' <summary>
    ''' The String value converts to the Integer field, so "12" stores 12 and the getter returns
    ''' "12"; text that is not a number fails to convert.
    ''' </summary>
    Public Property REM_COUNT As String
        Get
            Return _REM_COUNT
        End Get
        Set(value As String)
            _REM_COUNT = value
            Refresh()
        End Set
    End Property
    Private _BOTTOM_BORDER As Boolean
    Public Property BOTTOM_BORDER As Boolean
        Get
            Return _BOTTOM_BORDER
        End Get
        Set(value As Boolean)
            _BOTTOM_BORDER = value
            Refresh()
        End Set
    End Property
End Class
