Partial Public Module CustomModule

#Region "MyCustomButton"
    Public Class MyCustomButton
        Inherits Button
        ''' <summary>
        ''' The focus rectangle is drawn only when this is True, and it starts False.
        ''' </summary>
        Private FocusCues As Boolean = False

        'Must override the ShowFocusCues Property.
        Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
            Get
                Return FocusCues
            End Get
        End Property


        'Create a public property to set or get FocusCues.
        Public Property DisplayFocusCues() As Boolean
            Get
                Return FocusCues
            End Get
            Set(ByVal value As Boolean)
                FocusCues = value
            End Set
        End Property

        Public Sub New(ByVal Type As String)
            DisplayFocusCues = False
            MyBase.TabStop = False
            Me.Cursor = Cursors.Hand
            MyBase.Width = 23
            MyBase.FlatStyle = FlatStyle.Flat
            MyBase.FlatAppearance.BorderSize = 0
            ' These match BackColor, so the flat button shows no hover or press highlight.
            MyBase.FlatAppearance.MouseDownBackColor = SystemColors.Control
            MyBase.FlatAppearance.MouseOverBackColor = SystemColors.Control
            Me.BackColor = SystemColors.Control
            ' Any other Type leaves the button without an image. FromFile throws if the file is
            ' missing and keeps it locked while the image lives, until the button is disposed.
            If Type = "Search" Then
                MyBase.Image = Image.FromFile(Application.StartupPath & "/File/IMG/Search.png")
            ElseIf Type = "Add" Then
                MyBase.Image = Image.FromFile(Application.StartupPath & "/File/IMG/ADD.ICO")
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
            If disposing AndAlso Not IsNothing(MyBase.Image) Then MyBase.Image.Dispose()
        End Sub

    End Class

#End Region

End Module
