' A text variant of the tile: MyPanel11 and lbl both raise Click_Menu on click or double-click,
' and lbl carries the button's text, font and text color. Each setter stores its value in a field
' and copies it at once to the panel or the label. The getters return the field, not the child's
' current value. Pressing a mouse button on lbl paints the panel in the selected color until the
' button is released.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

<DefaultEvent("Click_Menu")> Public Class MyButton_Text
    Event Click_Menu(sender As MyButton_Text, e As EventArgs)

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
    ''' <summary>
    ''' Starts black, but lbl receives it only when the setter runs, so until then the label keeps
    ''' its designed color.
    ''' </summary>
    Dim _Font_color As Color = Color.Black
    <Category("Extra"), Description("Font_Color")>
    Public Property Font_Color() As Color
        Get
            Return _Font_color
        End Get
        Set(value As Color)
            _Font_color = value
            Me.lbl.ForeColor = value
        End Set
    End Property

    Dim _Curvature As Integer = 5
    <Category("Extra"), Description(" Curvature")>
    Public Property Curvature() As Integer
        Get
            Return _Curvature
        End Get
        Set(value As Integer)
            _Curvature = value
            Me.MyPanel11.Curvature = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing and is not pushed to lbl at construction, so the label shows its designed
    ''' text until Text_Button is set.
    ''' </summary>
    Dim _Text_Button As String
    <Category("Extra"), Description("Button Text")>
    Public Property Text_Button() As String
        Get
            Return _Text_Button
        End Get
        Set(value As String)
            _Text_Button = value
            Me.lbl.Text = value
        End Set
    End Property
    ''' <summary>
    ''' This is separate from the inherited Font property; only lbl receives it, and the panel's
    ''' font is untouched.
    ''' </summary>
    Dim _Font As Font
    <Category("Extra"), Description("Font")>
    Public Property Font_Button() As Font
        Get
            Return _Font
        End Get
        Set(value As Font)
            _Font = value
            Me.lbl.Font = value
        End Set
    End Property
    Private Sub MyPanel11_Click(sender As Object, e As EventArgs) Handles MyPanel11.Click, lbl.Click, MyPanel11.DoubleClick, lbl.DoubleClick
        RaiseEvent Click_Menu(Me, e)
    End Sub


    ''' <summary>
    ''' Only the label reacts to presses; unlike MyButton, there is no selected image to swap in.
    ''' </summary>
    Private Sub lbl_MouseDown(sender As Object, e As MouseEventArgs) Handles lbl.MouseDown
        Me.MyPanel11.BackColor = _BackColor_Selected
    End Sub

    Private Sub lbl_MouseUp(sender As Object, e As MouseEventArgs) Handles lbl.MouseUp
        Me.MyPanel11.BackColor = Me._BackColor
    End Sub
End Class
