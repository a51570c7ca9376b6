' Defines three custom WinForms controls that draw their own visuals. MyLabel paints a hover or
' selected highlight, its text, a 30x30 icon, separator lines and an optional count badge.
' Clicking a MyLabel clears the one other selected MyLabel among its siblings, so selection acts
' like a single choice within the parent. MyPictureBox rebuilds a circular, framed copy of its
' source bitmap whenever its size, frame width, frame color or source bitmap is set. MyRow is a
' panel holding three 30x40 picture-box buttons, and the delete button removes and disposes the
' row.
Imports POS.POS_MODULE
Public Class MyLabel
    Inherits Label
    ''' <summary>
    ''' Hover flag, set on mouse enter and cleared on mouse leave; with IsSelected it decides the
    ''' highlight, the text color and which image is drawn.
    ''' </summary>
    Private IsEnter As Boolean = False
    Public IsSelected As Boolean = False
    ''' <summary>
    ''' IMG1 is drawn in the normal state and IMG2 while hovered or selected; either may be Nothing,
    ''' and then no icon is drawn.
    ''' </summary>
    Public IMG1, IMG2 As Bitmap
    Private _ForeColor_Seleted As Color = Color.White
    Public Property ForeColor_Seleted() As Color
        Get
            Return _ForeColor_Seleted
        End Get
        Set(value As Color)
            _ForeColor_Seleted = value
        End Set
    End Property
    Private _Selected_BackColor As Color = Color.FromArgb(34, 43, 53)
    Public Property Selected_BackColor() As Color
        Get
            Return _Selected_BackColor
        End Get
        Set(value As Color)
            _Selected_BackColor = value
        End Set
    End Property
    Private _REM_COUNT As Integer = 0
    ''' <summary>
    ''' The backing field is an Integer, so a String assigned here must convert to a number; each
    ''' assignment repaints the label at once.
    ''' </summary>
    Public Property REM_COUNT() As String
        Get
            Return _REM_COUNT
        End Get
        Set(value As String)
            _REM_COUNT = value
            Me.Refresh()
        End Set
    End Property
    Public Sub New()
        Me.DoubleBuffered = True
        Me.Dock = DockStyle.Fill
        Me.Margin = New Padding
        Me.Padding = New Padding
    End Sub
    Protected Overrides Sub OnPaint(pe As PaintEventArgs)
        ' The highlight bar starts at x=20, y=8 and is 30 px high; on a label 200 px wide it is
        ' 180x30 and reaches the right edge.
        If IsEnter Or IsSelected Then
            Using br As New SolidBrush(Color.FromArgb(222, 37, 37))
                pe.Graphics.FillRectangle(br, 20, 8, Me.Width - 20, 30)
            End Using
        End If

        Dim _StringFormat = New StringFormat()
        _StringFormat.Alignment = StringAlignment.Near
        _StringFormat.LineAlignment = StringAlignment.Center
        ' Text starts at x=70, which leaves room for the 30 px icon drawn at x=20; the count badge
        ' reuses this rectangle but is right-aligned.
        Dim R As New Rectangle(70, 0, Me.Width - 70, Me.Height)
        Using br As New SolidBrush(If(IsEnter Or IsSelected, Color.White, POS_COLOR2))
            pe.Graphics.DrawString(Me.Text, Me.Font, br, R, _StringFormat)
        End Using
        _StringFormat.Dispose()

        Dim _IMG = If(IsEnter Or IsSelected, IMG2, IMG1)
        If Not IsNothing(_IMG) Then
            ' GET_IMG makes a new bitmap on every paint, so the Using block disposes it after
            ' drawing.
            Using scaled = GET_IMG(_IMG)
                pe.Graphics.DrawImage(scaled, 20, 8)
            End Using
        End If
        Dim pen = New Pen(Color.FromArgb(180, 222, 222, 222), 2)
        ' Only the first control in the parent draws a top line; every label draws a bottom line,
        ' so stacked labels share one line between neighbors.
        If Me.Parent.Controls.IndexOf(Me) = 0 Then
            pe.Graphics.DrawLine(pen, 0, 1, Me.Width, 1)
        End If
        pe.Graphics.DrawLine(pen, 0, Me.Height - 2, Me.Width, Me.Height - 2)
        pen.Dispose()
        ' The badge appears only for counts above zero; "N0" adds group separators, so 1234 shows
        ' as "1,234" in a culture that uses commas.
        If _REM_COUNT > 0 Then
            Dim _StringFormat2 = New StringFormat()
            _StringFormat2.Alignment = StringAlignment.Far
            _StringFormat2.LineAlignment = StringAlignment.Center
            Using f As New Font(Me.Font.FontFamily, Me.Font.Size + 2, FontStyle.Bold), br As New SolidBrush(If(IsEnter Or IsSelected, Color.White, Color.FromArgb(222, 37, 37)))
                pe.Graphics.DrawString(_REM_COUNT.ToString("N0"), f, br, R, _StringFormat2)
            End Using
            _StringFormat2.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Copies the source and draws it into a new 30x30 bitmap at 31x31, so the last pixel row and
    ''' column fall outside the target; the caller owns and disposes the result.
    ''' </summary>
    Private Function GET_IMG(B As Bitmap) As Bitmap
        Dim img As New Bitmap(B)
        Dim scale As New Bitmap(30, 30)
        Dim graph As Graphics = Graphics.FromImage(scale)
        graph.DrawImage(img, 0, 0, scale.Width + 1, scale.Height + 1)
        graph.Dispose() : img.Dispose()
        Return scale
    End Function
    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        IsEnter = True
        Me.Refresh()
    End Sub
    Protected Overrides Sub OnClick(e As EventArgs)
        ' Selection is set before the sibling is cleared and before Click is raised, so Click
        ' handlers already see this label as selected.
        IsSelected = True
        Clear_Selected()
        MyBase.OnClick(e)
    End Sub
    Private Sub Clear_Selected()
        ' Any exception here, for example from a label with no parent, is ignored and the click
        ' still goes on.
        Try
            ' The If guards the late-bound IsSelected read because And evaluates both sides; only
            ' the first selected sibling found is reset.
            Dim B = Me.Parent.Controls.Cast(Of Object)().Where(Function(r) If(TypeOf r Is MyLabel, r.IsSelected, False) And r IsNot Me And TypeOf r Is MyLabel).FirstOrDefault()
            If Not IsNothing(B) Then
                CType(B, MyLabel).IsSelected = False
                CType(B, MyLabel).IsEnter = False
                CType(B, MyLabel).Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        IsEnter = False
        Me.Refresh()
    End Sub
End Class
Public Class MyPictureBox
    Inherits PictureBox

    Private _IMG_Size As Size = Me.Size
    Public Property IMG_Size() As Size
        Get
            Return _IMG_Size
        End Get
        Set(value As Size)
            _IMG_Size = value
            ' Each setter below rebuilds Image from _IMG, so setting size, frame or color after
            ' the bitmap redraws it right away.
            Me.Image = MakeRoundedImage(_IMG)
        End Set
    End Property
    Private _IMG_FrameSize As Integer = 0
    Public Property IMG_FrameSize() As Integer
        Get
            Return _IMG_FrameSize
        End Get
        Set(value As Integer)
            _IMG_FrameSize = value
            Me.Image = MakeRoundedImage(_IMG)
        End Set
    End Property
    Private _FrameColor As Color = Color.Transparent
    Public Property FrameColor() As Color
        Get
            Return _FrameColor
        End Get
        Set(value As Color)
            _FrameColor = value
            Me.Image = MakeRoundedImage(_IMG)
        End Set
    End Property
    Private _IMG As Bitmap
    Public Property IMG() As Bitmap
        Get
            Return _IMG
        End Get
        Set(value As Bitmap)
            _IMG = value
            Me.Image = MakeRoundedImage(_IMG)
        End Set
    End Property
    ''' <summary>
    ''' Resizes the source to IMG_Size, fills an ellipse inset by the frame width with the image as
    ''' texture, then strokes the same ellipse. With 100x100 and frame 5, the ellipse is at (5,5),
    ''' 90x90, with a 5 px pen centered on its edge. Nothing in gives Nothing out.
    ''' </summary>
    Private Function MakeRoundedImage(SourceImg As Image) As Image
        If IsNothing(SourceImg) Then
            Return Nothing
        End If
        SourceImg = ResizeIMG_TO_Squar(SourceImg)
        Dim NewImg As New Bitmap(SourceImg.Width, SourceImg.Height)
        Dim g As Graphics = Graphics.FromImage(NewImg)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim tb As New TextureBrush(SourceImg)
        tb.TranslateTransform(0, 0)
        Dim p As New Drawing2D.GraphicsPath
        p.AddEllipse(IMG_FrameSize, IMG_FrameSize, SourceImg.Width - (IMG_FrameSize * 2), SourceImg.Height - (IMG_FrameSize * 2))
        g.FillPath(tb, p)
        Dim pn As New Pen(_FrameColor)
        pn.Width = IMG_FrameSize
        g.DrawEllipse(pn, IMG_FrameSize, IMG_FrameSize, SourceImg.Width - (IMG_FrameSize * 2), SourceImg.Height - (IMG_FrameSize * 2))
        ' SourceImg is now the resized copy, not the caller's bitmap, so disposing it leaves _IMG
        ' usable for later rebuilds.
        g.Dispose() : tb.Dispose() : p.Dispose() : pn.Dispose() : SourceImg.Dispose()
        Using NewImg
            Return New Bitmap(NewImg)
        End Using
    End Function
    Private Function ResizeIMG_TO_Squar(IMG As Image) As Image
        Dim p1 As New Bitmap(IMG)
        ' The image is stretched to IMG_Size without keeping its aspect ratio; it is square only
        ' when IMG_Size is square.
        Dim p2 As New Bitmap(_IMG_Size.Width, _IMG_Size.Height)
        Dim g As Graphics = Graphics.FromImage(p2)
        g.DrawImage(p1, 0, 0, p2.Width, p2.Height)
        g.Dispose() : p1.Dispose()
        Return p2
    End Function
    Public Sub New()
        Me.DoubleBuffered = True
    End Sub
End Class
Public Class MyRow
    Inherits Panel
    Public B_DEL, B_PLUS, B_MIN As PictureBox
    Public No As Integer = 0
    ''' <summary>
    ''' Only B_DEL's click is handled within this class; the buttons are named so they can be found
    ''' by name in the row's Controls.
    ''' </summary>
    Public Sub New(row As DataRow)
        Me.DoubleBuffered = True
        Me.Margin = New Padding
        Me.Padding = New Padding
        B_DEL = New PictureBox
        B_MIN = New PictureBox
        B_PLUS = New PictureBox
        B_DEL.Name = "B_DEL"
        B_PLUS.Name = "B_PLUS"
        B_MIN.Name = "B_MIN"

        B_DEL.SizeMode = PictureBoxSizeMode.Zoom
        B_MIN.SizeMode = PictureBoxSizeMode.Zoom
        B_PLUS.SizeMode = PictureBoxSizeMode.Zoom

        B_DEL.Cursor = Cursors.Hand
        B_MIN.Cursor = Cursors.Hand
        B_PLUS.Cursor = Cursors.Hand

        AddHandler B_DEL.Click, AddressOf DELETE_CLICK
        B_DEL.Size = New Size(30, 40)
        B_MIN.Size = New Size(30, 40)
        B_PLUS.Size = New Size(30, 40)

        B_DEL.Dock = DockStyle.None
        B_MIN.Dock = DockStyle.None
        B_PLUS.Dock = DockStyle.None

        Me.Controls.Add(B_DEL)
        Me.Controls.Add(B_MIN)
        Me.Controls.Add(B_PLUS)

    End Sub

    Protected Overrides Sub OnPaint(pe As PaintEventArgs)

        MyBase.OnPaint(pe)
    End Sub
    Private Sub DELETE_CLICK(sender As Object, e As EventArgs)
        ' The row is removed from its parent and disposed with its picture boxes.
        Me.Parent.Controls.Remove(Me)
        ' Disposing the panel also disposes the three picture boxes it contains.
        Me.Dispose()
    End Sub
End Class
