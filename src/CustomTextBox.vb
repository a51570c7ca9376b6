''' <summary>
''' Exposes T_1's ReadOnly and TextAlign settings through its own properties, and re-raises T_1's
''' KeyUp, MouseDown and Leave events as MyKeyUp, MyMouseDown and MyLeave, passing on the original
''' sender and arguments.
''' </summary>
Public Class CustomTextBox
    Public Property CustomTextBoxReadOnly As Boolean
        Get
            Return Me.T_1.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.T_1.ReadOnly = value
        End Set
    End Property

    Public Property CustomTextBoxAlign As HorizontalAlignment
        Get
            Return Me.T_1.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            Me.T_1.TextAlign = value
        End Set
    End Property

    Public Sub T_1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles T_1.KeyPress
        ' CustomTextBoxInputNumber is tested first, so with both flags set every key goes to
        ' DoubleInput; with neither set this handler leaves the key alone.
        If CustomTextBoxInputNumber = True Then
            DoubleInput(e, sender)
        ElseIf CustomTextBoxInputNumberInteger = True Then
            IntegerInput(e, sender)
        End If
    End Sub

    Public Sub T_1_KeyUp(sender As Object, e As KeyEventArgs) Handles T_1.KeyUp
        RaiseEvent MyKeyUp(sender, e)
    End Sub
    Public Event MyKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)

    Public Sub T_1_MouseDown(sender As Object, e As MouseEventArgs) Handles T_1.MouseDown
        RaiseEvent MyMouseDown(sender, e)
    End Sub
    Public Event MyMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

    Public Sub T_1_Leave(sender As Object, e As EventArgs) Handles T_1.Leave
        RaiseEvent MyLeave(sender, e)
    End Sub
    Public Event MyLeave(ByVal sender As Object, ByVal e As EventArgs)


    Property CustomTextBoxInputNumber As Boolean
    Property CustomTextBoxInputNumberInteger As Boolean
End Class
