''' <summary>
''' Modal dialog for editing a description: the box is filled from NullOK of the given text with the
''' caret at its end, and OK or cancel sets the result.
''' </summary>
Public Class DESC
    Public Sub New(ByVal Desc As String)
        InitializeComponent()
        T_DESC.Text = NullOK(Desc)
        T_DESC.Select(T_DESC.TextLength, 0)
    End Sub

    Public Sub DESC_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        MyIcon(Me)
        Top = 0
    End Sub

    Public Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles B_OK.Click, B_C.Click
        If sender Is B_OK Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else : Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub
End Class
