' The partial form sets up a journal-entry screen and keeps each entry to one foreign currency.
' The constructor prepares the detail grid, its data adapter and the header query. Field and Ctr
' each hold thirteen entries, listed in the same order. When grid accounts change,
' MyMaximumnCurrency checks their currencies and sets T_CUR. It then recalculates through
' MyCurrency(2) and Calculate_Detail_Again.
Imports MySql.Data.MySqlClient
Imports CustomClass.CustomModule

Partial Public Class GL_JE
    Inherits System.Windows.Forms.Form

    Public WithEvents MAIN As System.Windows.Forms.MenuStrip
    Public WithEvents B_N As System.Windows.Forms.Button
    Public WithEvents B_NUM As System.Windows.Forms.Button
    Public WithEvents M_ATTACH As System.Windows.Forms.ToolStripMenuItem

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BTN_GRID = DGV.att_Button

        Enable(False)
        ' Detail rows of ame_gl_je_det are matched by journal id plus line number, so both are
        ' needed to find a row.
        Da = MySqlDataAdapter({"ame_gl_je_det"}, "GL_JE", {"int_jid = @int_jid AND int_line = @int_line"}, Ds)
        GridProperty("GL-JE", "GL-JE", DGV)
        ' Columns are found by header text, not index, so a renamed header leaves its field
        ' Nothing.
        DGV.Columns.Cast(Of DataGridViewColumn).ToList.ForEach(Sub(es)
                                                                   Select Case es.Name
                                                                       Case "Account Id" : C_ACC = es
                                                                       Case "Class Id" : C_CLA = es
                                                                       Case "Date" : C_DAT = es
                                                                       Case "Description" : C_DESC = es
                                                                   End Select
                                                               End Sub)
        ' This uses a fixed index, so reordering the grid columns moves this format to another
        ' column.
        DGV.Columns(2).DefaultCellStyle.Format = "dd-MMM-yyyy"

        T_MOD.Text = "GL-JE"
        Prefix()
        MyCurrency(1)

        TableName = "ame_gl_je T1"

        OrderBy = "T1.int_jid"

        Field = "T1.int_jid, COALESCE(T1.var_modid, ''), COALESCE(T1.var_doctype, ''), " &
                "COALESCE(T1.var_docid, ''), COALESCE(T1.var_ref, ''), COALESCE(T1.var_desc, ''), " &
                "COALESCE(T1.var_status, ''), T1.dat_date, COALESCE(T1.var_docid, ''), " &
                "COALESCE(T1.dou_rate, 1), COALESCE(T1.dou_rate1, 1), " &
                "COALESCE(T1.var_cur, ''), COALESCE(T1.var_prefix, '')"

        Ctr = {T_ID, T_MOD, T_TYPE, T_NUM, T_REF, T_REM, L_STATUS, D_DATE, C_PREFIX, T_RATE1, T_RATE2, T_CUR, C_PREFIX}

        Cond = Nothing
    End Sub
    Dim T_CUR As New TextBox
    Dim T_RATE1 As New TextBox
    Dim T_RATE2 As New TextBox
    ' The functional-currency rounding difference of the lines, set by Calculate_Master.
    Dim T_RND1 As New TextBox
    Dim T_RND2 As New TextBox
    ' The grid's "Account Id", "Class Id", "Date" and "Description" columns.
    Dim C_ACC, C_CLA, C_DAT, C_DESC As DataGridViewColumn
    ' No transaction: the adapter's commands run on their own connections.
    Dim Tr As MySqlTransaction
    ''' <summary>
    ''' P1 is the currency code that T_CUR may take. P2 holds the Account Id, Account Name, Date and
    ''' Class Id values put back into the current row when the check fails.
    ''' </summary>
    Public Sub MyMaximumnCurrency(P1 As String, P2() As Object)
        ' Val returns 0 for blank or non-numeric ids, so those rows are left out.
        Dim mArr As Object() = DGV.Rows.Cast(Of DataGridViewRow).Where(Function(s) Val(NullOK(s.Cells("Account Id").Value)) <> 0).Select(Function(x) x.Cells("Account Id").Value).ToArray
        If mArr.Length > 0 Then
            Dim Dt As DataTable

            ' This asks for the currencies, other than the home currency in T_DR_FUN.T_2, of the
            ' listed active accounts. The row count below is taken as how many such currencies
            ' there are.
            Dt = GetTable("ame_mt_acc T1", "UPPER(COALESCE(T1.var_cur, '')) AS `var_cur`", Nothing, {"var_cur", "<>", T_DR_FUN.T_2.Text.Trim, "AND", "COALESCE(T1.tin_inactive, 0)", "=", 0, "AND", "T1.var_id", "IN", mArr}, Nothing, "COALESCE(T1.var_cur, '')")

            ' For example, with home MYR, accounts in USD and EUR give two rows and reach the
            ' warning branch.
            Select Case Dt.Rows.Count
                Case 0
                    T_CUR.Text = T_DR_FUN.T_2.Text.Trim.ToUpper
                Case 1
                    ' When P1 equals the home currency, T_CUR keeps its current value.
                    If P1 <> T_DR_FUN.T_2.Text.Trim.ToUpper Then
                        T_CUR.Text = P1
                    End If
                Case Else
                    MsgBox("Only one foreign currency is allowed per journal entry." & vbNewLine & "The currency of the selected accounts must be the same currency or your home currency.", MsgBoxStyle.Exclamation, AppMsg)
                    Dim cRow As DataGridViewRow
                    cRow = DGV.Rows(DGV.CurrentCell.RowIndex)
                    cRow.Cells("Account Id").Value = P2(0)
                    cRow.Cells("Account Name").Value = P2(1)
                    cRow.Cells("Date").Value = P2(2)
                    cRow.Cells("Class Id").Value = P2(3)
                    ' Leaving here skips the recalculation, so T_CUR and the amounts stay as they
                    ' were.
                    Exit Sub
            End Select
        Else
            T_CUR.Text = P1
        End If
        MyCurrency(2)

        Calculate_Detail_Again()
    End Sub
End Class
