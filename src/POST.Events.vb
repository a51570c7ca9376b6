' Event handlers for a posting form. Filter changes, Enter in the search box, menu clicks and grid
' double-clicks lead either to LoadSysPost, which reloads the list, or to Click_Open and
' Click_Action, which act on it. Picking a new type resets range and search to "All" before
' reloading. The chosen status decides which of the post, repost and delete menu items are
' enabled. MyValidJournal maps a GetFunction result code to a user message.
Partial Public Class POST
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A True result means the entry failed and the user has been told why. Code 1 is reported as
    ''' an invalid account, code 2 as unbalanced debits and credits, and any other code returns
    ''' False.
    ''' </summary>
    Public Function MyValidJournal(P1 As String) As Boolean
        Dim v = GetFunction("AME_FUN_VALID_GL_JE", "P1", P1)
        If v = 1 Then
            Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INVALID, "Account")
            Return True
        ElseIf v = 2 Then
            MsgBox("The transaction is not in balance. Please make sure the total amount in the debit column equals the total amount in the credit column.", MsgBoxStyle.Exclamation, AppMsg)
            Return True
        End If
        Return False
    End Function

#Region "Control Code"
    Public Sub D_F_ValueChanged(sender As Object, e As EventArgs) Handles D_T.ValueChanged, D_F.ValueChanged
        ' Only user edits reload the list; a value set from code while the picker lacks focus
        ' exits here.
        If Not sender.Focused Then Exit Sub
        LoadSysPost()
    End Sub
    Public Sub C_TYPE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles C_TYPE.SelectedIndexChanged, C_RANGE.SelectedIndexChanged, C_STATUS.SelectedIndexChanged
        If Not sender.Focused Then Exit Sub
        If sender Is C_TYPE Then
            LoadSysDateRange(C_RANGE, D_F, D_T)
            LoadSysPostSearch(C_TYPE.Text.Trim)
            ' A status the user already chose is kept.
            If C_STATUS.SelectedIndex = -1 Then C_STATUS.SelectedItem = "Open"
            C_RANGE.SelectedItem = "All"
            C_SEARCH.SelectedItem = "All"
            LoadSysPost()
        ElseIf sender Is C_STATUS Then
            LoadSysPost()
        ElseIf sender Is C_RANGE Then
            LoadSysDateRange(C_RANGE, D_F, D_T)
            LoadSysPost()
        End If
        ' "open" enables only post and "posted" enables repost and delete; any other status leaves
        ' all three disabled.
        EnableCtrl(False, M_POST, M_REPOST, M_DELETE)
        Select Case C_STATUS.Text.Trim.ToLower
            Case "open" : M_POST.Enabled = True
            Case "posted" : EnableCtrl(True, M_REPOST, M_DELETE)
        End Select
    End Sub

#End Region

#Region "Menu Code"
    Public Sub M_Click(sender As Object, e As EventArgs) Handles M_OPEN.Click, M_CLOSE.Click, M_POST.Click, M_REPOST.Click, M_DELETE.Click
        Select Case True
            Case sender Is M_OPEN : Click_Open()
            Case sender Is M_POST : Click_Action(Action.POST)
            Case sender Is M_REPOST : Click_Action(Action.REPOST)
            Case sender Is M_DELETE : Click_Action(Action.DELETE)
            Case sender Is M_CLOSE : Close()
        End Select
    End Sub
#End Region

#Region "DGV CODE"
    Public Sub DGV_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGV.CellDoubleClick
        ' Header clicks (row -1) and the first column do not open a row.
        If e.RowIndex = -1 Or e.ColumnIndex = 0 Then Exit Sub
        Click_Open()
    End Sub
#End Region

#Region "Searching Code"
    Public Sub POST_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MyIcon(Me)
        MyOverFlowMenuStrip(MAIN)
    End Sub
    Public Sub T_SEARCH_KeyPress(sender As Object, e As KeyPressEventArgs) Handles T_SEARCH.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            LoadSysPost()
        End If
    End Sub

#End Region

#Region "Action Code"
    Public Enum Action As Integer
        POST = 0
        REPOST = 1
        DELETE = 2
    End Enum
#End Region

End Class
