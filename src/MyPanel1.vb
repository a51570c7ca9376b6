Imports System.Drawing.Drawing2D
''' <summary>
''' A panel with rounded corners: the back colour (at OPACICTY percent) fills the rounded shape
''' and BorderColor draws its edge.
''' </summary>
Public Class MyPanel1
    Inherits Panel

    ''' <summary>
    ''' A Pen made from the default Transparent colour draws nothing visible, so no border appears
    ''' until BorderColor is set.
    ''' </summary>
    Public Property BorderColor As Color = Color.Transparent
    Public Property Curvature As Integer = 0
    ''' <summary>
    ''' Read as a percentage and clamped to 0–100 when painting; 50 gives alpha CInt(50 * 255 / 100)
    ''' = CInt(127.5) = 128.
    ''' </summary>
    Public Property OPACICTY As Short = 100

    Public Sub New()
        Me.DoubleBuffered = True
        Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    Private Function RoundedPath(r As Rectangle) As GraphicsPath
        Dim p As New GraphicsPath
        ' d is the corner diameter: twice Curvature, capped at the shorter side, so Curvature 10
        ' on a 100 by 15 rectangle gives d = 15.
        Dim d As Integer = Math.Min(Curvature * 2, Math.Min(r.Width, r.Height))
        If d <= 0 Then
            p.AddRectangle(r)
        Else
            p.AddArc(r.X, r.Y, d, d, 180, 90)
            p.AddArc(r.Right - d, r.Y, d, d, 270, 90)
            p.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            p.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
            p.CloseFigure()
        End If
        Return p
    End Function

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' Corners outside the rounded path take the parent's colour, or the system control colour
        ' when the parent's is fully transparent.
        If Parent IsNot Nothing Then e.Graphics.Clear(If(Parent.BackColor.A = 0, SystemColors.Control, Parent.BackColor))
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        Using p = RoundedPath(New Rectangle(0, 0, Width - 1, Height - 1))
            Using b As New SolidBrush(Color.FromArgb(CInt(Math.Max(0, Math.Min(100, OPACICTY)) * 255 / 100), BackColor))
                e.Graphics.FillPath(b, p)
            End Using
            Using pen As New Pen(BorderColor)
                e.Graphics.DrawPath(pen, p)
            End Using
        End Using
    End Sub
End Class
