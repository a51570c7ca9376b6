''' <summary>
''' Shows one menu group: a header label, five border labels and a panel, plMenuDetail, that holds
''' ctrMenuDetail tiles. The border, header and padding properties write straight to those child
''' controls, so changes show at once. The MenuDetail properties and IMGZoom are only stored here.
''' AddMenuDetails copies them onto each tile as it creates it, so set them before adding tiles.
''' Tile clicks are raised again as this control's Click_Menu. ClearMenuDetails disposes the tiles
''' and their pictures.
''' </summary>
Public Class ctrMenu
    Dim _BorderWidth As Integer = 1
    ''' <summary>
    ''' The value is converted to an integer. It sets the height of the horizontal border labels and
    ''' the width of the vertical ones, so 2 draws every edge two pixels thick. A non-numeric string
    ''' fails at the conversion.
    ''' </summary>
    Property BorderWidth() As String
        Get
            Return _BorderWidth
        End Get
        Set(ByVal value As String)
            _BorderWidth = value

            lblBorderButtom.Height = value
            lblBorderIn.Height = value
            lblBorderLeft.Width = value
            lblBorderRight.Width = value
            lblBorderTop.Height = value
        End Set
    End Property

    Dim _BorderColor As Color = Color.Black
    Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal value As Color)
            _BorderColor = value

            lblBorderButtom.BackColor = value
            lblBorderIn.BackColor = value
            lblBorderLeft.BackColor = value
            lblBorderRight.BackColor = value
            lblBorderTop.BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' Pads only the left and right sides of plMenu by the same amount, so the getter reads just
    ''' Padding.Left. 5 gives 5, 0, 5, 0.
    ''' </summary>
    Property PaddingInside() As Integer
        Get
            Return plMenu.Padding.Left
        End Get
        Set(ByVal value As Integer)
            plMenu.Padding = New System.Windows.Forms.Padding(value, 0, value, 0)
        End Set
    End Property

    Property HeaderHeight() As Integer
        Get
            Return lblHeader.Height
        End Get
        Set(ByVal value As Integer)
            lblHeader.Height = value
        End Set
    End Property

    Property HeaderText() As String
        Get
            Return lblHeader.Text
        End Get
        Set(ByVal value As String)
            lblHeader.Text = value
        End Set
    End Property

    Property HeaderTextColor() As Color
        Get
            Return lblHeader.ForeColor
        End Get
        Set(ByVal value As Color)
            lblHeader.ForeColor = value
        End Set
    End Property

    Property HeaderTextFont() As Font
        Get
            Return lblHeader.Font
        End Get
        Set(ByVal value As Font)
            lblHeader.Font = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this or the other MenuDetail values later does not restyle tiles that were already
    ''' added.
    ''' </summary>
    Dim _MenuDetailBackColor As Color = Color.Transparent
    Public Property MenuDetailBackColor() As Color
        Get
            Return _MenuDetailBackColor
        End Get
        Set(ByVal value As Color)
            _MenuDetailBackColor = value
        End Set
    End Property

    Dim _MenuDetailOnHoverColor As Color = Color.Transparent
    Public Property MenuDetailOnHoverColor() As Color
        Get
            Return _MenuDetailOnHoverColor
        End Get
        Set(ByVal value As Color)
            _MenuDetailOnHoverColor = value
        End Set
    End Property

    Dim _MenuDetailTextFont As Font
    Public Property MenuDetailTextFont() As Font
        Get
            Return _MenuDetailTextFont
        End Get
        Set(ByVal value As Font)
            _MenuDetailTextFont = value
        End Set
    End Property

    Dim _MenuDetailTextColor As Color = Color.Black
    Public Property MenuDetailTextColor() As Color
        Get
            Return _MenuDetailTextColor
        End Get
        Set(ByVal value As Color)
            _MenuDetailTextColor = value
        End Set
    End Property

    Dim _MenuDetailOnHoverTextColor As Color = Color.Black
    Public Property MenuDetailOnHoverTextColor() As Color
        Get
            Return _MenuDetailOnHoverTextColor
        End Get
        Set(ByVal value As Color)
            _MenuDetailOnHoverTextColor = value
        End Set
    End Property

    Dim _IMGZoom As Integer = 10
    Public Property IMGZoom() As Integer
        Get
            Return _IMGZoom
        End Get
        Set(value As Integer)
            _IMGZoom = value
        End Set
    End Property

    Public Event Click_Menu(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Each tile is a square whose side is plMenuDetail's height at the moment it is added. Later
    ''' height changes don't resize existing tiles. A blank or missing image path fails FileExists,
    ''' so that picture is left as Nothing.
    ''' </summary>
    Public Sub AddMenuDetails(MenuName As String, MenuText As String, Optional ByRef IMG As String = "", Optional ByRef OnhoverIMG As String = "")
        Dim m As New ctrMenuDetail()

        m.Dock = DockStyle.Left
        m.Size = New Size(plMenuDetail.Height, plMenuDetail.Height)
        m.Name = MenuName
        m.TextMenu = MenuText
        m.IMGZoom = _IMGZoom
        ' A missing image file leaves the picture as Nothing, and the tile is still added. The tile
        ' keeps a copy, so the file is closed at once.
        If FileExists(IMG) Then
            Using b = Bitmap.FromFile(IMG)
                m.IMG = New Bitmap(b)
            End Using
        Else
            m.IMG = Nothing
        End If

        If FileExists(OnhoverIMG) Then
            Using b = Bitmap.FromFile(OnhoverIMG)
                m.OnHoverIMG = New Bitmap(b)
            End Using
        Else
            m.OnHoverIMG = Nothing
        End If

        m.Normalcolor = _MenuDetailBackColor
        m.OnHovercolor = _MenuDetailOnHoverColor
        m.TextFont = _MenuDetailTextFont
        m.Textcolor = _MenuDetailTextColor
        m.OnHoverTextColor = _MenuDetailOnHoverTextColor
        ' All tiles share one forwarding handler, so a listener tells them apart by the sender.
        AddHandler m.Click_Menu, AddressOf MenuClick

        plMenuDetail.Controls.Add(m)
    End Sub

    Public Sub ClearMenuDetails()
        ' The tiles and the pictures AddMenuDetails loaded for them are released.
        For Each m As ctrMenuDetail In plMenuDetail.Controls.Cast(Of ctrMenuDetail).ToList
            m.Dispose()
            ' The pictures were created per tile in AddMenuDetails, so nothing else holds them,
            ' and they are freed here along with the tile.
            If Not IsNothing(m.IMG) Then m.IMG.Dispose()
            If Not IsNothing(m.OnHoverIMG) Then m.OnHoverIMG.Dispose()
        Next
        plMenuDetail.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Raised again unchanged, so the sender stays whatever the tile passed.
    ''' </summary>
    Private Sub MenuClick(sender As Object, e As EventArgs)
        RaiseEvent Click_Menu(sender, e)
    End Sub
End Class
