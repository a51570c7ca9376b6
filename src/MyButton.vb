' A clickable tile built from MyPanel11 and pb that raises its own Click_Menu event when either
' part is clicked or double-clicked. Each property setter stores the value in a field and, for the
' original color, image and curvature, copies it straight to the child controls. The field
' defaults are not copied at construction. While a mouse button is held on pb, the panel shows the
' selected color and pb shows the selected image; releasing the button restores the stored
' originals.
Imports System.ComponentModel
''' <summary>
''' DefaultEvent makes Click_Menu the event that the forms designer wires up when the control is
''' double-clicked.
''' </summary>
<DefaultEvent("Click_Menu")> Public Class MyButton
    Event Click_Menu(sender As MyButton, e As EventArgs)

    Dim _BackColor As Color = Color.FromArgb(170, 170, 170)
    <Category("Extra"), Description(" Background Color Original")>
    Public Property BackColor1() As Color
        Get
            Return _BackColor
        End Get
        Set(value As Color)
            _BackColor = value
            Me.MyPanel11.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' This value is only read in pb_MouseDown, so setting it changes nothing on screen until the
    ''' next press.
    ''' </summary>
    Dim _BackColor_Selected As Color = Color.FromArgb(222, 80, 60)
    <Category("Extra"), Description(" Background Color When Select")>
    Public Property BackColor_Selected() As Color
        Get
            Return _BackColor_Selected
        End Get
        Set(value As Color)
            _BackColor_Selected = value
        End Set
    End Property
    Dim _IMG As Bitmap
    <Category("Extra"), Description(" Background Image Original")>
    Public Property IMG() As Bitmap
        Get
            Return _IMG
        End Get
        Set(value As Bitmap)
            _IMG = value
            pb.Image = IMG
        End Set
    End Property
    Dim _IMG_Selected As Bitmap
    <Category("Extra"), Description(" Background Image When Select")>
    Public Property IMG_Selected() As Bitmap
        Get
            Return _IMG_Selected
        End Get
        Set(value As Bitmap)
            _IMG_Selected = value
        End Set
    End Property
    Dim _Curvature As Integer = 5
    <Category("Extra"), Description(" Curvature")>
    Public Property Curvature() As String
        Get
            Return _Curvature
        End Get
        Set(value As String)
            _Curvature = value
            Me.MyPanel11.Curvature = value
        End Set
    End Property
    Private Sub MyPanel11_Click(sender As Object, e As EventArgs) Handles MyPanel11.Click, pb.Click, MyPanel11.DoubleClick, pb.DoubleClick
        RaiseEvent Click_Menu(Me, e)
    End Sub


    ''' <summary>
    ''' Only presses on pb are handled here, so a press on the panel area outside pb leaves the
    ''' colors unchanged.
    ''' </summary>
    Private Sub pb_MouseDown(sender As Object, e As MouseEventArgs) Handles pb.MouseDown
        Me.MyPanel11.BackColor = _BackColor_Selected
        If Not IsNothing(_IMG_Selected) Then pb.Image = _IMG_Selected
    End Sub

    Private Sub pb_MouseUp(sender As Object, e As MouseEventArgs) Handles pb.MouseUp
        Me.MyPanel11.BackColor = Me._BackColor
        ' This is the same Nothing check as in MouseDown, so the original image is put back only
        ' when a press actually swapped it out.
        If Not IsNothing(_IMG_Selected) Then pb.Image = _IMG
    End Sub
End Class
