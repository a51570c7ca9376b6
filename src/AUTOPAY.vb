''' <summary>
''' Modal dialog for entering a cash payment capped at an amount due. The constructor takes the
''' starting cash, the amount due and the decimal places. OK closes the dialog only when the entered
''' cash is within the amount due. The caller then reads the entered cash from Balance, which
''' returns a one-element array.
''' </summary>
Public Class AUTOPAY
    Dim P_AMT As Double, P_DEC_AMT As Integer = 2
    Public Sub New(ByVal Balance() As Double)
        InitializeComponent()
        ' Balance must hold at least three elements: index 0 is the starting cash, index 1 is the
        ' ceiling checked in OK_Click, and index 2 is the decimal count.
        P_AMT = Balance(1)
        P_DEC_AMT = CInt(Balance(2))
        T_CASH.Text = ToDoubleFormat(Balance(0), P_DEC_AMT)
    End Sub

    Public Sub AUTOPAY_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        MyIcon(Me)
        Top = 0
    End Sub

    Public Function Balance() As Double()
        '   1.    Total Cash Paid (Amount to Tag Payment to Invoice using Cash)
        Dim L_Balance(0) As Double
        L_Balance(0) = ToDouble(T_CASH.Text.Trim, P_DEC_AMT)
        Return L_Balance
    End Function

    Public Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_OK.Click, B_CANCEL.Click

        If sender Is B_OK Then
            Dim Total_Payment As Double = ToDouble(T_CASH.Text.Trim, P_DEC_AMT)
            ' Only a strictly larger payment is refused; with two decimals and 100 due, 100.00
            ' passes and 100.01 is rejected.
            If Total_Payment > P_AMT Then
                MsgBox("- Total Payment : " & ToDoubleFormat(Total_Payment, P_DEC_AMT) & " is bigger than " & vbNewLine & _
                       "- Total Amount Due : " & ToDoubleFormat(P_AMT, P_DEC_AMT) & vbNewLine & _
                       "Operation not allowed!", MsgBoxStyle.Exclamation, AppMsg)
                T_CASH.Focus()
                T_CASH.SelectAll()
                ' None keeps the dialog open. B_OK has no result of its own: Mono closes a modal form
                ' as soon as a button's result is set.
                Me.DialogResult = Windows.Forms.DialogResult.None
                Return
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Public Sub T_CASH_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles T_CASH.MouseDown
        Dim MyTextbox As TextBox = TryCast(sender, TextBox)
        ' This parses with two decimals rather than P_DEC_AMT; a zero value empties the box so
        ' typing starts fresh.
        If ToDouble(MyTextbox.Text, 2) = 0 Then
            MyTextbox.Clear()
        Else
            MyTextbox.Text = ToDFNum(MyTextbox.Text)
            MyTextbox.SelectAll()
        End If
    End Sub

    Public Sub T_CASH_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles T_CASH.Leave
        Dim MyTextbox As TextBox = TryCast(sender, TextBox)
        MyTextbox.Text = ToDoubleFormat(MyTextbox.Text, P_DEC_AMT)
    End Sub
End Class
