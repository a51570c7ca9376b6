''' <summary>
''' Two controls for a home screen: a flow panel that stretches each child to its own width, and a
''' Label-based tile that draws a 70 by 70 image above centered text and highlights on hover. The
''' panel recomputes child widths on every resize, leaving room for the vertical scroll bar when it
''' is visible. On mouse enter, a tile repaints with its hover image and color. It then tries to
''' clear the hover state of the other tiles in the same parent.
''' </summary>
Public Class MyFlowLayoutPanel
    Inherits FlowLayoutPanel

    Dim P_NO As String = "1"
    Public P_NAME As String = "P"
    Public Sub New()
        DoubleBuffered = True
        Margin = New Padding
        Padding = New Padding
    End Sub
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)

    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)

    End Sub
    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        ResizeControl()
        MyBase.OnResize(eventargs)
    End Sub
    Public Sub ResizeControl()
        Dim vScrollBarWidth As Integer = 0

        If VerticalScroll.Visible Then
            vScrollBarWidth = SystemInformation.VerticalScrollBarWidth
        End If

        ' Example: a 300 px panel with a visible 17 px scroll bar gives each child 300 - 2 - 17 =
        ' 281 px.
        Controls.Cast(Of Control)().ToList().ForEach(Sub(c) c.Width = Me.Width - 2 - vScrollBarWidth)
    End Sub
End Class
Public Class MyHome
    Inherits Label

    Dim IsEnter As Boolean = False
    Public IMG1 As Bitmap
    Public IMG2 As Bitmap

    Public Sub New()
        DoubleBuffered = True
        AllowDrop = True
        Cursor = Cursors.Hand
        BorderStyle = BorderStyle.None
        ' Turning AutoSize off keeps the fixed 100 by 130 size set below, which the text and image
        ' placement in OnPaint relies on.
        AutoSize = False
        BackColor = Color.Transparent
        Font = New Font("Segoe UI", 9)
        ForeColor = POS.POS_MODULE.POS_COLOR2
        Padding = New Padding
        Margin = New Padding
        ImageAlign = ContentAlignment.TopCenter
        Size = New Size(100, 130)
        TextAlign = ContentAlignment.BottomCenter
    End Sub
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' MyBase.OnPaint is not called, so the label's own text and image drawing never runs; this
        ' method draws both itself.
        Dim _IMG As Bitmap = If(IsEnter = True, IMG2, IMG1)
        If Not IsNothing(_IMG) Then
            _IMG = GET_IMG(_IMG)
        End If
        ' GET_IMG always returns an image 70 px wide, so H is 70 with or without an image. The
        ' text then starts at 80 px, leaving 50 px of a default 130 px tile.
        Dim H As Integer = If(IsNothing(_IMG), 70, _IMG.Width)
        Dim _Rectangle As New Rectangle(0, H + 10, Me.Width, Me.Height - H - 10)
        Dim stringFormat As New StringFormat()
        stringFormat.Alignment = StringAlignment.Center
        stringFormat.LineAlignment = StringAlignment.Near
        Using b As New SolidBrush(If(IsEnter = True, POS.POS_MODULE.POS_COLOR1, POS.POS_MODULE.POS_COLOR2))
            pe.Graphics.DrawString(Me.Text, Me.Font, b, _Rectangle, stringFormat)
        End Using
        stringFormat.Dispose()
        If Not IsNothing(_IMG) Then
            ' With the default 100 px width, X = (100 - 70) / 2 = 15, which centers the image
            ' horizontally.
            Dim X As Integer = (Me.Width - H) / 2
            pe.Graphics.DrawImage(_IMG, X, 0)
            ' The 70x70 copy made above is dropped after each paint.
            _IMG.Dispose()
        End If
    End Sub

    Private Function GET_IMG(b As Bitmap) As Bitmap
        Dim _B As New Bitmap(b)
        ' The copy is stretched to 70 by 70 whatever its aspect ratio, and the caller owns and
        ' disposes the result.
        Dim BB = New Bitmap(70, 70)
        Dim g As Graphics = Graphics.FromImage(BB)
        g.DrawImage(_B, 0, 0, BB.Width, BB.Height)
        g.Dispose() : _B.Dispose()

        Return BB
    End Function
    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        IsEnter = True
        Me.Refresh()

        Clear_Selected()
    End Sub
    Private Sub Clear_Selected()
        Try
            ' Cast throws if any sibling is not a MyHome, and a missing Parent also throws. The
            ' empty Catch swallows either error, and then no sibling is reset.
            Me.Parent.Controls.Cast(Of MyHome)().Where(Function(r) Not r Is Me).ToList().ForEach(Sub(r)
                                                                                                     r.IsEnter = False
                                                                                                     r.Refresh()
                                                                                                 End Sub)
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        IsEnter = False
        Me.Refresh()
    End Sub

End Class
