' Journal-entry form logic that converts each grid line's foreign debit (column 5) or credit
' (column 6) into functional columns 9 and 10 at the rate in T_RATE1, then totals all lines into
' the four total boxes and the rounding difference. Calculate_Detail handles one edited cell,
' Calculate_Detail_Again reconverts every line, and both end in Calculate_Master, so the totals
' always follow the grid. Grid Enter (sent as F12) and the cell button feed edits and picked
' accounts into that path, and MyAccount fills a line from its account. Menu and navigation
' buttons dispatch to form-level routines, and navigation refreshes the form through Pagination
' with the current ID.
Imports CustomClass.MT
Imports CustomClass.IE
Imports CustomClass.FA
Imports CustomClass.POS
Imports SYSMAIN.SYSMAIN
Imports CrystalDecisions.Shared
Imports CustomClass.IN
Imports CustomClass.SA

Partial Public Class GL_JE
    Inherits System.Windows.Forms.Form


#Region "Method"

    ''' <summary>
    ''' Converts the edited side of one line and keeps the line one-sided: a nonzero debit clears
    ''' both credit cells and vice versa. For example, debit 2.50 at rate 4100 puts 10250 in column
    ''' 9 and zeroes columns 6 and 10. Other columns skip conversion but still refresh totals, while
    ''' the grid's new row returns before any totals are refreshed.
    ''' </summary>
    Public Sub Calculate_Detail(ByVal ColInd As Integer, ByVal RowInd As Integer)
        Dim R As DataGridViewRow
        R = DGV.Rows(RowInd)
        If R.IsNewRow = True Then Exit Sub

        If ColInd = 5 Then
            Dim DrMoney As Double
            Dim Rate As Double
            ' A rate of zero or below counts as 1, so an empty or unset rate copies the foreign
            ' amount unchanged into the functional column.
            Rate = If(ToDoubleNoRound(T_RATE1.Text.Trim) <= 0, 1, ToDoubleNoRound(T_RATE1.Text.Trim))
            DrMoney = ToDouble(R.Cells(5).Value, P_DEC_AMT_FOR)
            R.Cells(9).Value = ToDouble(DrMoney * Rate, P_DEC_AMT_FUN)
            ' A zero amount leaves the opposite side alone, so clearing a debit does not wipe an
            ' existing credit.
            If DrMoney <> 0 Then
                R.Cells(6).Value = 0
                R.Cells(10).Value = 0
            End If
        ElseIf ColInd = 6 Then
            Dim CrMoney As Double
            Dim Rate As Double

            Rate = If(ToDoubleNoRound(T_RATE1.Text.Trim) <= 0, 1, ToDoubleNoRound(T_RATE1.Text.Trim))
            CrMoney = ToDouble(R.Cells(6).Value, P_DEC_AMT_FOR)
            R.Cells(10).Value = ToDouble(CrMoney * Rate, P_DEC_AMT_FUN)
            If CrMoney <> 0 Then
                R.Cells(5).Value = 0
                R.Cells(9).Value = 0
            End If
        End If

        Calculate_Master()
    End Sub

    ''' <summary>
    ''' Sums are rebuilt from scratch on each call, so calling it repeatedly is harmless; rows whose
    ''' first cell is empty are left out of every total.
    ''' </summary>
    Public Sub Calculate_Master()
        Dim DrForTotal As Double = 0
        Dim CrForTotal As Double = 0
        Dim DrFunTotal As Double = 0
        Dim CrFunTotal As Double = 0

        DGV.Rows.Cast(Of DataGridViewRow).Where(Function(row) (row.IsNewRow = False)).ToList.ForEach(
            Sub(R)
                If (R.Cells(0).Value <> "") Then
                    DrForTotal += ToDouble(R.Cells(5).Value, P_DEC_AMT_FOR)
                    CrForTotal += ToDouble(R.Cells(6).Value, P_DEC_AMT_FOR)
                    DrFunTotal += ToDouble(R.Cells(9).Value, P_DEC_AMT_FUN)
                    CrFunTotal += ToDouble(R.Cells(10).Value, P_DEC_AMT_FUN)
                End If
            End Sub)

        T_DR.T_1.Text = ToDoubleFormat(DrForTotal, P_DEC_AMT_FOR)
        T_CR.T_1.Text = ToDoubleFormat(CrForTotal, P_DEC_AMT_FOR)
        T_DR_FUN.T_1.Text = ToDoubleFormat(DrFunTotal, P_DEC_AMT_FUN)
        T_CR_FUN.T_1.Text = ToDoubleFormat(CrFunTotal, P_DEC_AMT_FUN)
        ' What the line-by-line conversion leaves out of balance in the functional currency.
        T_RND1.Text = ToDouble(DrFunTotal - CrFunTotal, P_DEC_AMT_FUN)
        ' T_RND2 always shows the same difference as T_RND1.
        T_RND2.Text = T_RND1.Text
    End Sub

    ''' <summary>
    ''' Reconverts every line after the rate changes, choosing the side from column 3: "DR" converts
    ''' the debit, any other value (including empty) converts the credit. Unlike Calculate_Detail it
    ''' does not zero the other side.
    ''' </summary>
    Public Sub Calculate_Detail_Again()
        Dim Rate As Double
        Rate = If(ToDoubleNoRound(T_RATE1.Text.Trim) <= 0, 1, ToDoubleNoRound(T_RATE1.Text.Trim))

        DGV.Rows.Cast(Of DataGridViewRow).Where(Function(row) (row.IsNewRow = False)).ToList.ForEach(
                Sub(R)
                    If (R.Cells(0).Value <> "") Then
                        If R.Cells(3).Value = "DR" Then
                            ' Example: rate 3.333 and two lines of 1.00 give 3.33 each when
                            ' rounded to two places, totalling 6.66, while one 2.00 credit gives
                            ' 6.67, so T_RND1 shows -0.01.
                            R.Cells(9).Value = ToDouble(R.Cells(5).Value * Rate, P_DEC_AMT_FUN)
                        Else
                            R.Cells(10).Value = ToDouble(R.Cells(6).Value * Rate, P_DEC_AMT_FUN)
                        End If
                    End If
                End Sub)
        Calculate_Master()
    End Sub

#End Region

#Region "Event"
    ''' <summary>
    ''' The four navigation buttons share one handler: each moves through MOVE_F/P/N/L with the same
    ''' table, field, order and condition, and Pagination then reloads from whatever ID that leaves
    ''' in T_ID.
    ''' </summary>
    Public Sub Pagination_Click(sender As Object, e As EventArgs) Handles B_L.Click, B_F.Click, B_P.Click, B_N.Click
        Try
            If sender Is B_F Then
                MOVE_F(TableName, Field, OrderBy, OFFSET.GL_JE, Ctr, Cond, 0)
            ElseIf sender Is B_P Then
                MOVE_P(TableName, Field, OrderBy, OFFSET.GL_JE, Ctr, Cond, 0)
            ElseIf sender Is B_N Then
                MOVE_N(TableName, Field, OrderBy, OFFSET.GL_JE, Ctr, Cond, 0)
            Else
                MOVE_L(TableName, Field, OrderBy, OFFSET.GL_JE, Ctr, Cond, 0)
            End If
            ' Any failure during the move or the reload is shown as an error message instead of
            ' being thrown.
            Pagination(T_ID.Text.Trim)
        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub
    Public Sub Menu_Click(sender As Object, e As EventArgs) Handles M_NEW.Click, M_SAVE.Click, M_ACTION_1.Click, M_ACTION_2.Click, M_COPY_1.Click, M_COPY_2.Click, M_EXP.Click, M_PRINT.Click, M_IMP.Click, M_DELETE.Click, M_CLOSE.Click, M_ATTACH.Click
        If sender Is M_NEW Then
            Click_New()
        ElseIf sender Is M_SAVE Then
            Click_Save()
        ElseIf sender Is M_DELETE Then
            Click_Delete()
        ElseIf sender Is M_PRINT Then
            Click_Preview()
        ElseIf sender Is M_COPY_1 Then
            Click_Copy_To()
        ElseIf sender Is M_COPY_2 Then
            Click_Copy_From()
        ElseIf sender Is M_ACTION_1 Then
            Click_Post()
        ElseIf sender Is M_ACTION_2 Then
            Click_Post_Delete()
        ElseIf sender Is M_ATTACH Then
            ' The upload dialog receives the module name and entry ID, and MyAttachFile runs after
            ' it closes using the folder "GL_JE\" plus the ID.
            Dim obj As New MT_UPLOAD
            With obj
                .Param.Add("GL_JE")
                .Param.Add(T_ID.Text.Trim)
                .ShowDialog()
                MyAttachFile("GL_JE\" & T_ID.Text.Trim, "", M_ATTACH)
            End With
        ElseIf sender Is M_IMP Then
            ' A True result from MyPermission ends the handler before the import dialog opens;
            ' export below follows the same rule.
            If MyPermission(FrmRep.FRM, Permission.IMPORT, UCase(Me.Name)) Then Exit Sub
            With New SYS_IE(IE.SYS_IE.IMP_EXP.Import, SYS_IE.FORM_NAME.GL_JE, "journal entry")
                .Text = "Journal Entry"
                .ShowDialog()
            End With
        ElseIf sender Is M_EXP Then
            If MyPermission(FrmRep.FRM, Permission.EXPORT, UCase(Me.Name)) Then Exit Sub
            With New SYS_IE(IE.SYS_IE.IMP_EXP.Export, SYS_IE.FORM_NAME.GL_JE, "journal entry")
                .Text = "Journal Entry"
                .ShowDialog()
            End With
        ElseIf sender Is M_CLOSE Then
            Me.Close()
        End If
    End Sub

    Public Sub GL_JE_Load(sender As Object, e As EventArgs) Handles Me.Load
        MyIcon(Me)
        ' MyOverFlowMenuStrip is applied to MAIN once, when the form loads.
        MyOverFlowMenuStrip(MAIN)
    End Sub

    Public Sub T_ID_KeyPress(sender As Object, e As KeyPressEventArgs) Handles T_ID.KeyPress
        ' Enter finds the typed entry: the index stops one row before it and B_N steps onto it.
        If e.KeyChar = ControlChars.Cr Then
            ' An ID with no matching int_jid shows a not-found warning and leaves the navigation
            ' index unchanged.
            If Not Exist("ame_gl_je", "int_jid", {"int_jid", "=", T_ID.Text.Trim}, {}, False) Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_NOT_FOU) : Exit Sub
            ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", T_ID.Text.Trim, "")
            B_N.PerformClick()
        End If
    End Sub

    Public Sub C_PREFIX_MouseDown(sender As Object, e As MouseEventArgs) Handles C_PREFIX.MouseDown
        ' The prefix list is reloaded on every mouse down, so it reflects current data before the
        ' list opens.
        Prefix_Refresh(C_PREFIX)
    End Sub

    ''' <summary>
    ''' The grid sends F12 for Enter: the cell is committed and the line converted, a typed account
    ''' fills its line, and the next editable cell follows, on a new line after the last column.
    ''' </summary>
    Public Sub DGV_KeyDown(sender As Object, e As KeyEventArgs) Handles DGV.KeyDown
        ' Only F12 is handled; other keys and a grid without a current cell pass through
        ' untouched.
        If e.KeyCode <> Keys.F12 OrElse DGV.CurrentCell Is Nothing Then Exit Sub
        Dim C As DataGridViewCell = DGV.CurrentCell
        Dim R As DataGridViewRow = C.OwningRow
        ' The line as it was before the edit, for MyMaximumnCurrency to restore.
        Dim Arr() As Object = {R.Cells(C_ACC.Name).Value, R.Cells("Account Name").Value, R.Cells(C_DAT.Name).Value, R.Cells(C_CLA.Name).Value}
        ' EndEdit must come first, so Calculate_Detail reads the value just typed rather than the
        ' old cell value.
        DGV.EndEdit()
        Calculate_Detail(C.ColumnIndex, C.RowIndex)
        ' The side label follows the debit: a line with zero debit is labelled "CR" even when its
        ' credit is also zero; Calculate_Detail_Again relies on this label.
        If C.ColumnIndex = 5 Or C.ColumnIndex = 6 Then R.Cells(3).Value = If(ToDouble(R.Cells(5).Value) <> 0, "DR", "CR")
        If C.OwningColumn Is C_ACC AndAlso NullOK(C.Value) <> "" Then MyAccount(R, Arr)
        ' The next stop is the visible, editable column with the next higher DisplayIndex, so
        ' reordered or hidden columns are respected.
        Dim Col As DataGridViewColumn = DGV.Columns.Cast(Of DataGridViewColumn).Where(Function(x) x.Visible AndAlso Not x.ReadOnly AndAlso x.DisplayIndex > C.OwningColumn.DisplayIndex).OrderBy(Function(x) x.DisplayIndex).FirstOrDefault
        If Col Is Nothing Then
            ' From the last editable column the cursor moves to the account cell of the row below,
            ' which for the last line is the grid's new row.
            DGV.CurrentCell = DGV.Rows(R.Index + 1).Cells(C_ACC.Index)
            DGV.Auto_NewRow()
        Else
            DGV.CurrentCell = R.Cells(Col.Index)
        End If
    End Sub

    ''' <summary>
    ''' The cell button of the account and class columns: OK fills the cell, Yes (Add New) creates
    ''' the record. A pick on the new row goes into a line added above it.
    ''' </summary>
    Public Sub BTN_GRID_Click(sender As Object, e As EventArgs) Handles BTN_GRID.Click
        ' A pick on the new row first adds a real line, which sits just above the new row at
        ' RowCount - 2, and keeps the same column.
        If DGV.CurrentRow.IsNewRow Then
            DGV.Rows.Add()
            DGV.CurrentCell = DGV.Rows(DGV.RowCount - 2).Cells(DGV.CurrentCell.ColumnIndex)
        End If
        Dim R As DataGridViewRow = DGV.CurrentRow
        Dim Arr() As Object = {R.Cells(C_ACC.Name).Value, R.Cells("Account Name").Value, R.Cells(C_DAT.Name).Value, R.Cells(C_CLA.Name).Value}
        ' The button's Tag records which column opened it; anything other than the account column
        ' is treated as a class.
        Dim Acc As Boolean = BTN_GRID.Tag = C_ACC.Name
        With New DIALOG
            .Pro_ProcedureName = If(Acc, "AME_PRO_DIALOG_MT_ACC", "AME_PRO_DIALOG_MT_CLA")
            ' The current cell text is passed to the dialog procedure as its only parameter.
            .Pro_Param.Add(NullOK(DGV.CurrentCell.Value))
            .Pro_AddNew = True
            Select Case .ShowDialog
                Case DialogResult.OK
                    ' The first cell of the selected dialog row becomes the cell value.
                    DGV.CurrentCell.Value = .dgv.SelectedRows(0).Cells(0).Value
                    If Acc Then MyAccount(R, Arr)
                Case DialogResult.Yes
                    If Acc Then MyAddNewAccount(R) Else MyAddNewClass(R)
            End Select
        End With
        ' A line left empty by Close goes again.
        DGV.RemoveRowNothing()
    End Sub

    ''' <summary>
    ''' Fills the name and date of a line from its account and checks the entry's currency. An
    ''' unknown account only clears the name; Save refuses it.
    ''' </summary>
    Sub MyAccount(R As DataGridViewRow, Arr() As Object)
        ' Only active accounts (tin_inactive = 0) are found, and a missing currency comes back as
        ' an empty string.
        Dim Dt As DataTable = GetTable("ame_mt_acc", "var_name, COALESCE(var_cur, '')", Nothing, {"var_id", "=", NullOK(R.Cells(C_ACC.Name).Value), "AND", "tin_inactive", "=", 0})
        If Dt.Rows.Count = 0 Then R.Cells("Account Name").Value = Nothing : Exit Sub
        R.Cells("Account Name").Value = Dt(0)(0)
        ' The line date is set only when the module is GL-JE, combining the header date with the
        ' current time of day.
        If T_MOD.Text.Trim = "GL-JE" Then R.Cells(C_DAT.Name).Value = D_DATE.Value.Date.Add(Now.TimeOfDay)
        ' The upper-cased account currency and the pre-edit values in Arr go to
        ' MyMaximumnCurrency.
        MyMaximumnCurrency(Dt(0)(1).ToString.ToUpper, Arr)
    End Sub
#End Region

End Class
