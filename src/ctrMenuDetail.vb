''' <summary>
''' A menu-item user control shows an image in pb and a caption in lbl on Panel1. It switches to
''' hover colors and image while the pointer is over it, and reports any click or double click
''' through one event. Property setters store values in backing fields, and some also push them
''' straight to the child controls. The hover values are applied only by the mouse handlers. IMGZoom
''' is read only when the control loads, so it must be set before then.
''' </summary>
Public Class ctrMenuDetail
    Dim _IMG As Bitmap
#Region "Property"
    Public Event Click_Menu(sender As Object, e As EventArgs)
    Public Property IMG As Bitmap
        Get
            Return _IMG
        End Get
        Set(ByVal value As Bitmap)
            ' Besides showing at once, this image is restored on mouse leave and used on hover
            ' when no hover image is set.
            _IMG = value
            pb.Image = value
        End Set
    End Property

    Dim _OnHoverIMG As Bitmap
    Public Property OnHoverIMG As Bitmap
        Get
            Return _OnHoverIMG
        End Get
        Set(ByVal value As Bitmap)
            ' Only stored; it first appears on the next mouse enter.
            _OnHoverIMG = value
        End Set
    End Property

    Public Property TextMenu As String
        Get
            Return lbl.Text
        End Get
        Set(ByVal value As String)
            lbl.Text = value
        End Set
    End Property

    Dim _OnHoverTextColor As Color = Color.Black
    Public Property OnHoverTextColor As Color
        Get
            Return _OnHoverTextColor
        End Get
        Set(ByVal value As Color)
            _OnHoverTextColor = value
        End Set
    End Property


    Dim _OnHovercolor As Color = Color.FromArgb(0, 164, 207)
    Public Property OnHovercolor As Color
        Get
            Return _OnHovercolor
        End Get
        Set(ByVal value As Color)
            _OnHovercolor = value
        End Set
    End Property

    Dim _Textcolor As Color = Color.Black
    Public Property Textcolor As Color
        Get
            Return _Textcolor
        End Get
        Set(ByVal value As Color)
            _Textcolor = value
            lbl.ForeColor = value
        End Set
    End Property

    Dim _TextFont As Font = New Font("Segoe UI", 10)
    ' Font 
    Public Property TextFont As Font
        Get
            Return _TextFont
        End Get
        Set(ByVal value As Font)
            _TextFont = value
            lbl.Font = value
        End Set
    End Property

    Dim _Normalcolor As Color = Color.Transparent
    Public Property Normalcolor As Color
        Get
            Return _Normalcolor
        End Get
        Set(ByVal value As Color)
            ' Applied at once as the back color and restored on every mouse leave.
            _Normalcolor = value
            Me.BackColor = value
        End Set
    End Property


    Dim _IMGZoom As Integer = 10
    Public Property IMGZoom As Integer
        Get
            Return _IMGZoom
        End Get
        Set(ByVal value As Integer)
            _IMGZoom = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Wired to the control and all three child controls, so the look resets whichever part the
    ''' pointer leaves.
    ''' </summary>
    Private Sub ctrMenuDetail_MouseLeave(sender As Object, e As EventArgs) Handles Panel1.MouseLeave, lbl.MouseLeave, pb.MouseLeave, Me.MouseLeave
        Me.BackColor = _Normalcolor
        lbl.ForeColor = _Textcolor
        pb.Image = _IMG
    End Sub

    Private Sub ctrMenuDetail_MouseEnter(sender As Object, e As EventArgs) Handles Panel1.MouseEnter, lbl.MouseEnter, pb.MouseEnter, Me.MouseEnter
        Me.BackColor = _OnHovercolor
        lbl.ForeColor = _OnHoverTextColor
        ' With no hover image, the normal image stays, so the picture is never blanked on hover.
        If IsNothing(_OnHoverIMG) Then
            pb.Image = _IMG
        Else
            pb.Image = _OnHoverIMG
        End If

    End Sub

    Private Sub pb_Click(sender As Object, e As EventArgs) Handles Panel1.Click, lbl.Click, pb.DoubleClick, Panel1.DoubleClick, pb.Click, lbl.DoubleClick, Me.Click, Me.DoubleClick
        ' The sender is the user control, not the child that was clicked.
        RaiseEvent Click_Menu(Me, e)
    End Sub

    Private Sub ctrMenuDetail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' For example, with pb at 60×40 and IMGZoom 10, xpad is 20, giving left and right padding
        ' of 20 and top and bottom padding of 10. With an odd xpad such as 21, CInt(20.5) rounds
        ' to 20.
        Dim xpad As Integer = pb.Width - pb.Height
        Panel1.Padding = New System.Windows.Forms.Padding(CInt(xpad / 2 + _IMGZoom), _IMGZoom, CInt(xpad / 2 + _IMGZoom), _IMGZoom)
    End Sub
End Class
