' Label-based tab header: while the mouse is over it, the text takes Color_Selected and OnPaint
' draws a two-pixel strip of that color along the bottom. The mouse handlers set the shared
' IsEnter flag and refresh, and OnPaint reads it. A click repaints, resets the flag on one
' matching sibling header, then raises Click.
Imports System.Drawing.Drawing2D
Public Class MyTabHeader
    Inherits Label
    Private IsEnter As Boolean = False
    Public Color_Selected As Color = Color.FromArgb(34, 43, 53)
    Public Color_Normal As Color = Color.Black
    Public Sub New()
        MyBase.New
        Me.DoubleBuffered = True
    End Sub
    Protected Overrides Sub OnPaint(pe As PaintEventArgs)
        MyBase.OnPaint(pe)
        If (IsEnter = True) Then
            ' Starts two pixels above the bottom, and the excess height is clipped, so a
            ' 30-pixel-high label fills only rows 28 and 29.
            Dim RecFillMouse As Rectangle = New Rectangle(0, (Me.Height - 2), Me.Width, Me.Height)
            Using b As New SolidBrush(Color_Selected)
                pe.Graphics.FillRectangle(b, RecFillMouse)
            End Using
        End If
    End Sub
    Private Function GET_IMG() As Bitmap
        Dim templateImage As Bitmap = New Bitmap(Me.Image)
        Dim NBitMap As Bitmap = New Bitmap((Me.Width - 50), Me.Height)
        Dim gfx As Graphics = Graphics.FromImage(NBitMap)
        gfx.InterpolationMode = InterpolationMode.HighQualityBicubic
        gfx.DrawImage(templateImage, 0, 0, NBitMap.Width, NBitMap.Height)
        Return NBitMap
    End Function

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        IsEnter = True
        Me.ForeColor = Color_Selected
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnClick(e As EventArgs)
        Refresh()
        Clear_Selected()
        MyBase.OnClick(e)
    End Sub
    Private Sub Clear_Selected()
        Try
            ' Members of each item are late-bound, and any exception, such as when there is no
            ' parent, is swallowed by the empty Catch.
            Dim Htemp As Object = Me.Parent.Controls.Cast(Of Object).Where(Function(r) TypeOf r Is CustomClass.MyTabHeader AndAlso r.IsSelected And r IsNot Me And TypeOf r Is CustomClass.MyTabHeader).FirstOrDefault
            If IsNothing(Htemp) = False Then
                TryCast(Htemp, CustomClass.MyTabHeader).IsEnter = False
                TryCast(Htemp, CustomClass.MyTabHeader).Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        IsEnter = False
        Me.ForeColor = Color_Normal
        Me.Refresh()
    End Sub
End Class
