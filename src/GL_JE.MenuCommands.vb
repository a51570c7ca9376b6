' Menu commands of the journal entry form: starting, saving, deleting, previewing and copying
' entries, plus the account, class and currency lookups used while editing the grid. M_SAVE.Tag
' carries the edit mode between calls: an empty tag makes Click_Save insert a new header with the
' next free id, and any other value makes it update the entry whose id is in T_ID. MyCurrency
' fills the rate fields, decimal places and grid formats that Click_Save later reads when it
' rounds totals. Click_New, Click_Copy_From and Click_Copy_To each reset the tag, T_ID and
' ARR_INDEX(OFFSET.GL_JE) together so the next save takes the intended path.
Imports CrystalDecisions.CrystalReports.Engine
Imports CustomClass.CustomModule
Imports System.Math
Partial Public Class GL_JE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hidden again each time Click_New starts an entry.
    ''' </summary>
    Private WithEvents BTN_GRID As System.Windows.Forms.Button

    Sub MyAddNewAccount(rr As DataGridViewRow)
        DGV.EndEdit()
        Dim m As New MT.MT_ACC
        With m
            .StartPosition = FormStartPosition.CenterScreen
            .ShowInTaskbar = False
            .M_NEW.PerformClick()
            ' The current row's account, name, date and class are captured before the dialog
            ' opens, so arr keeps the values from before the new account was applied.
            Dim curRow As DataGridViewRow = DGV.Rows(DGV.CurrentCell.RowIndex)
            Dim arr() As Object = {curRow.Cells("Account Id").Value, curRow.Cells("Account Name").Value, curRow.Cells("Date").Value, curRow.Cells("Class Id").Value}
            ' Only a Yes result copies the account; the selected row of the dialog's grid supplies
            ' id in cell 0 and name in cell 1.
            If .ShowDialog() = DialogResult.Yes Then
                Dim r As DataGridViewRow = .DGV.Rows(.DGV.CurrentCell.RowIndex)
                rr.Cells("Account Id").Value = r.Cells(0).Value
                rr.Cells("Account Name").Value = r.Cells(1).Value
                If T_MOD.Text.Trim = "GL-JE" Then
                    ' Joins the picker's date to the current time of day, e.g. the chosen day at
                    ' 00:00 and the time now 14:05 give that day at 14:05.
                    rr.Cells(2).Value = D_DATE.Value.Date.Add(Now.TimeOfDay)
                End If
                ' Beyond the first row, the class is inherited from the row just above the grid's
                ' current cell.
                If rr.Index <> 0 Then
                    Dim prevRow As DataGridViewRow = DGV.Rows(DGV.CurrentCell.RowIndex - 1)
                    rr.Cells("Class Id").Value = prevRow.Cells("Class Id").Value
                End If
                ' Called with the new account's currency upper-cased, where NullOK lets a null
                ' currency cell be passed.
                Call MyMaximumnCurrency(NullOK(r.Cells("Currency").Value).ToUpper, arr)
            End If
        End With
    End Sub
    Sub MyAddNewClass(rr As DataGridViewRow)
        Dim m As New MT.MT_CLA
        With m
            .StartPosition = FormStartPosition.CenterScreen
            .ShowInTaskbar = False
            .M_NEW.PerformClick()
            ' As with accounts, only a Yes result writes the chosen class id (cell 0) into the
            ' row.
            If .ShowDialog() = DialogResult.Yes Then
                Dim r As DataGridViewRow = .DGV.Rows(.DGV.CurrentCell.RowIndex)
                rr.Cells("Class Id").Value = r.Cells(0).Value
            End If
        End With
    End Sub

    Sub MyCurrency(P_ACTION As Integer)
        Dim St_Procedure As String = "AME_PRO_LOAD_CUR_RATE_DEC_NEW"
        Dim DS As DataSet
        Dim DR As DataRow
        ' Looks up the rate for T_CUR on the form's date as a yyyy-MM-dd string; when no row comes
        ' back every setting is left as it was.
        DS = GetProcedure(St_Procedure, "P1", T_CUR.Text.Trim, "P2", "GL", "P3", D_DATE.Value.Date.ToString("yyyy-MM-dd"))
        If DS.Tables(0).Rows.Count > 0 Then
            DR = DS.Tables(0).Rows(0)
            Select Case P_ACTION

                ' Action 1 treats the returned currency as both functional and foreign, so both
                ' decimal counts match, both rates are 1 and all four amount headers show that
                ' currency.
                Case 1
                    P_DEC_AMT_FUN = CInt(DR("C_DEC_AMT"))
                    P_DEC_AMT_FOR = P_DEC_AMT_FUN
                    T_CUR.Text = DR("C_CUR")
                    T_RATE1.Text = 1
                    T_RATE2.Text = 1
                    L_RATE.Text = ("Exchange Rate : 1 " & DR("C_CUR") & " = 1 " & DR("C_CUR"))
                    T_DR_FUN.T_2.Text = DR("C_CUR")
                    T_CR_FUN.T_2.Text = DR("C_CUR")
                    DGV.Columns("Debit (Fun. Currency)").HeaderText = "Debit (" & DR("C_CUR") & ")"
                    DGV.Columns("Credit (Fun. Currency)").HeaderText = "Credit (" & DR("C_CUR") & ")"
                    DGV.Columns("Debit").HeaderText = "Debit (" & DR("C_CUR") & ")"
                    DGV.Columns("Credit").HeaderText = "Credit (" & DR("C_CUR") & ")"
                Case Else
                    ' Only action 2 loads the stored rates; any other action keeps the rates
                    ' already in T_RATE1 and T_RATE2.
                    If P_ACTION = 2 Then
                        T_RATE1.Text = DR("C_RATE")
                        T_RATE2.Text = DR("C_VALUE")
                    End If
                    P_DEC_AMT_FOR = CInt(DR("C_DEC_AMT"))
                    P_DEC_RATE_FOR = CInt(DR("C_DEC_RATE"))
                    ' The label direction follows C_TYPE, e.g. with rate value 3.5 it reads 1
                    ' functional = 3.5 foreign for Home To Foreign, otherwise 1 foreign = 3.5
                    ' functional.
                    If DR("C_TYPE") = "Home To Foreign" Then
                        L_RATE.Text = ("Exchange Rate : 1 " & T_DR_FUN.T_2.Text.Trim & " = " & T_RATE2.Text.Trim & " " & T_CUR.Text.Trim)
                    Else
                        L_RATE.Text = ("Exchange Rate : 1 " & T_CUR.Text.Trim & " = " & T_RATE2.Text.Trim & " " & T_DR_FUN.T_2.Text.Trim)
                    End If
                    ' Grid columns 5 and 6 are formatted with the foreign decimal count and 9 and
                    ' 10 with the functional one, e.g. 2 decimals gives "N2".
                    DGV.IsNumberDoubleIndex = {5, 6, 9, 10}
                    DGV.IsNumberDoubleFormatIndex = {"N" & P_DEC_AMT_FOR, "N" & P_DEC_AMT_FOR, "N" & P_DEC_AMT_FUN, "N" & P_DEC_AMT_FUN}
                    T_DR.T_2.Text = T_CUR.Text.Trim
                    T_CR.T_2.Text = T_CUR.Text.Trim
                    DGV.Columns("Debit").HeaderText = "Debit (" & T_CUR.Text.Trim & ")"
                    DGV.Columns("Credit").HeaderText = "Credit (" & T_CUR.Text.Trim & ")"
            End Select
            ' The rate button is enabled only when the returned row is not marked C_DEF.
            B_RATE.Enabled = Not DR("C_DEF")
        End If
        ' Outside the GL-JE module the rate button stays disabled, even after the line above.
        If T_MOD.Text.Trim.ToUpper <> "GL-JE" Then
            B_RATE.Enabled = False
        End If
    End Sub
    Sub Enable(ByVal Enable As Boolean)
        ' Header fields first, then menu commands, all switched to the same state.
        EnableCtrl(Enable, B_NUM, T_MOD, T_TYPE, T_NUM, D_DATE, T_REF, T_REM, C_PREFIX)
        EnableCtrl(Enable, M_SAVE, M_DELETE, M_PRINT, M_COPY, M_COPY_1, M_COPY_2, M_ACTION, M_ACTION_1, M_ACTION_2, M_ATTACH)
    End Sub

    Sub Clear()
        ClearCtrl({D_DATE, L_STATUS, T_MOD, T_TYPE, T_NUM, T_REF, T_REM, T_DR.T_1, T_CR.T_1, T_DR.T_2, T_CR.T_2, T_DR_FUN.T_1, T_CR_FUN.T_1, DGV, T_CUR}, True)

    End Sub
    Sub Click_New()
        Enable(True)
        Clear()
        ' The module is set before Prefix() and MyCurrency, which read the form after Clear has
        ' emptied it.
        T_MOD.Text = "GL-JE"
        Prefix()
        T_ID.Text = "***NEW***"
        M_SAVE.Tag = ""
        M_ATTACH.Image = Nothing
        BTN_GRID.Visible = False
        ' Index -1 marks that no stored entry is loaded.
        ARR_INDEX(OFFSET.GL_JE) = -1
        EnableCtrl(False, M_DELETE, M_PRINT, M_COPY_1, M_ACTION, M_ATTACH)
        ' Runs last so the functional currency, rates and headers are refilled after Clear.
        MyCurrency(1)
    End Sub
    Sub Click_Save()
        Try
            If M_SAVE.Tag = "" Then
                ' A True result from MyPermission ends the save; ADD is checked for new entries
                ' and EDIT for existing ones.
                If MyPermission(FrmRep.FRM, Permission.ADD, UCase(Me.Name)) Then Exit Sub
            Else
                If MyPermission(FrmRep.FRM, Permission.EDIT, UCase(Me.Name)) Then Exit Sub
            End If
            If Permission_Save() Then Exit Sub
            Dim Str_Docid As String = ""
            Dim Int_Id As Integer
            If M_SAVE.Tag = "" Then
                ' The next id is the highest stored id plus one, and COALESCE makes it 1 on an
                ' empty table.
                Int_Id = GetTable("ame_gl_je T1", "COALESCE(MAX(T1.int_jid), 0) + 1", Nothing, Nothing, Nothing, Nothing)(0)(0)
                If T_MOD.Text.Trim = "GL-JE" Then
                    ' Only GL-JE entries get a generated document number from the selected prefix;
                    ' other modules keep the number typed in T_NUM.
                    Str_Docid = GetFunction("AME_FUN_PREFIX_CUSTOM", "P1", C_PREFIX.SelectedValue, "P2", "GL-JE", "P3", 1)
                Else
                    Str_Docid = T_NUM.Text.Trim
                End If
            Else
                Str_Docid = T_NUM.Text.Trim
                Int_Id = T_ID.Text.Trim
                ' An existing entry is saved only while its status is still Open; otherwise a
                ' not-found warning ends the save.
                If Exist("ame_gl_je", "int_jid", {"int_jid", "=", Int_Id, "AND", "var_status", "=", "Open"}, {"journal entry", CStr(Int_Id)}, False) = False Then
                    Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_NOT_FOU, "journal entry", Int_Id)
                    Exit Sub
                End If
            End If
            ' A rate of zero or below is stored as 1.
            Dim Rate As Double = If(ToDoubleNoRound(T_RATE1.Text.Trim) <= 0, 1, ToDoubleNoRound(T_RATE1.Text.Trim))

            If M_SAVE.Tag = "" Then
                ' Details are written under the same id before the header row is inserted.
                Insert_Detail(Int_Id)
                InsertTable("ame_gl_je", "int_jid", Int_Id, "var_modid", T_MOD.Text.Trim, "var_doctype", T_TYPE.Text.Trim,
                    "var_docid", Str_Docid, "var_ref", T_REF.Text.Trim, "var_desc", T_REM.Text.Trim,
                    "var_prefix", C_PREFIX.SelectedValue, "var_create", UID, "dat_create", Now, _
                    "dat_date", D_DATE.Value.Date.Add(Now.TimeOfDay), _
                    "dou_tamt", ToDouble(T_DR.T_1.Text.Trim, P_DEC_AMT_FOR), "dou_tnet", ToDouble(T_DR.T_1.Text.Trim, P_DEC_AMT_FOR),
                    "var_acctype", "GL", "var_cur", T_CUR.Text.Trim, "dou_rate", Rate, "dou_rate1", ToDouble(T_RATE2.Text.Trim, P_DEC_RATE_FOR), _
                    "dou_funamt", ToDouble(T_CR_FUN.T_1.Text.Trim, P_DEC_AMT_FOR), "dou_funnet", ToDouble(T_CR_FUN.T_1.Text.Trim, P_DEC_AMT_FOR))

                L_STATUS.Text = "Open"
                ' After the first insert the tag is set, so the next save updates this id instead
                ' of inserting again.
                M_SAVE.Tag = "SAVE"
                T_ID.Text = Int_Id
                T_NUM.Text = Str_Docid
                MyLog(ModuleType.GL_JE, ActionType.INSERT, T_ID.Text.Trim)
                Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_INS, "journal entry", Int_Id)

            Else
                Insert_Detail(Int_Id)
                ' Updates the same columns as the insert, but writes the modifier and modify time
                ' instead of the creator.
                UpdateTable("ame_gl_je", {"int_jid", "=", Int_Id},
                    "var_modid", T_MOD.Text.Trim, "var_doctype", T_TYPE.Text.Trim,
                    "var_docid", Str_Docid, "var_ref", T_REF.Text.Trim, "var_desc", T_REM.Text.Trim,
                    "var_prefix", C_PREFIX.SelectedValue, "var_modify", UID, "dat_modify", Now, _
                     "dat_date", D_DATE.Value.Date.Add(Now.TimeOfDay), _
                    "dou_tamt", ToDouble(T_DR.T_1.Text.Trim, P_DEC_AMT_FOR), "dou_tnet", ToDouble(T_DR.T_1.Text.Trim, P_DEC_AMT_FOR),
                    "var_acctype", "GL", "var_cur", T_CUR.Text.Trim, "dou_rate", Rate, "dou_rate1", ToDouble(T_RATE2.Text.Trim, P_DEC_RATE_FOR), _
                    "dou_funamt", ToDouble(T_CR_FUN.T_1.Text.Trim, P_DEC_AMT_FOR), "dou_funnet", ToDouble(T_CR_FUN.T_1.Text.Trim, P_DEC_AMT_FOR))

                MyLog(ModuleType.GL_JE, ActionType.UPDATE, T_ID.Text.Trim)
                Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_UPD, "journal entry", Int_Id)
            End If
            MyStatus()
        Catch ex As Exception
            ' Any exception during saving ends up here as an error message.
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub

    Sub Click_Delete()
        Try
            If MyPermission(FrmRep.FRM, Permission.DELETE, UCase(Me.Name)) Then Exit Sub
            ' Only an Open entry can be deleted, and only after the user confirms.
            If Exist("ame_gl_je", "var_status", {"var_status", "=", "Open", "AND", "int_jid", "=", T_ID.Text.Trim}, New String() {}, False) Then
                If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_DEL, "journal entry", T_ID.Text.Trim) Then
                    ' The row is kept and only its status changes to Deleted.
                    UpdateTable("ame_gl_je", {"int_jid", "=", T_ID.Text.Trim}, "var_status", "Deleted")
                    MyLog(ModuleType.GL_JE, ActionType.DELETE, T_ID.Text.Trim)
                    Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_DEL, "journal entry", T_ID.Text.Trim)
                    ' The stored index is refreshed from the deleted id before B_N is clicked.
                    ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", T_ID.Text.Trim, "")
                    B_N.PerformClick()

                End If
            End If
        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try

    End Sub
    Sub Click_Preview()
        If MyPermission(FrmRep.FRM, Permission.PRINT, UCase(Me.Name)) Then Exit Sub
        Dim FRM As Rep1.RPT_JE = New Rep1.RPT_JE
        With FRM
            .Text = "Make Journal Entry"
            ' The report receives its parameters in this order: entry id, module GL-JE, currency.
            .Param.Add(T_ID.Text.Trim)
            .Param.Add("GL-JE")
            .Param.Add(T_CUR.Text.Trim)
            .ShowDialog()
        End With
    End Sub
    Sub Click_Copy_From()
        ' The id is kept because B_N.PerformClick below loads the chosen purchase's journal entry
        ' into the form.
        Dim str As String = T_ID.Text.Trim
        Dim frm As New DIALOG
        With frm
            .Pro_ProcedureName = "AME_PRO_DIALOG_AP_IN"
            .Pro_Param.Add("")
            If .ShowDialog = DialogResult.OK Then
                Dim r As DataGridViewRow = .dgv.SelectedRows(0)
                ' The document number in the first cell of the picked row is matched against AP-IN
                ' journal headers.
                Dim dt As DataTable = GetTable("ame_gl_je", "int_jid", Nothing, {"var_modid", "=", "AP-IN", "AND", "var_docid", "=", r.Cells(0).Value}, Nothing, Nothing)
                If dt.Rows.Count = 0 Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_NOT_FOU) : Exit Sub
                ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", dt(0)(0), "")
                B_N.PerformClick()
                ' If the id that was shown before still exists, the copied content is kept under
                ' that id and a save updates it; otherwise it becomes a new entry.
                If Exist("ame_gl_je", "int_jid", {"int_jid", "=", str}, {"journal entry", str}, False) = True Then
                    M_SAVE.Tag = "Save"
                    T_ID.Text = str
                Else
                    T_ID.Text = "***NEW***"
                    M_SAVE.Tag = ""
                End If
                ClearCtrl({L_STATUS}, True)
                ' From here on the loaded copy counts as unsaved: status cleared, index reset,
                ' editing enabled and delete, print and action disabled.
                ARR_INDEX(OFFSET.GL_JE) = -1
                Enable(True)
                EnableCtrl(False, M_DELETE, M_PRINT, M_COPY_1, M_ACTION)

            End If
        End With
    End Sub
    Sub Click_Copy_To()
        ' Turns the loaded entry into an unsaved copy; the empty tag makes the next save insert it
        ' with a fresh id and, for GL-JE, a fresh document number.
        T_ID.Text = "***NEW***"

        M_SAVE.Tag = ""
        ClearCtrl({L_STATUS}, True)
        ARR_INDEX(OFFSET.GL_JE) = -1
        Enable(True)
        EnableCtrl(False, M_DELETE, M_PRINT, M_COPY_1, M_ACTION)
    End Sub
End Class
