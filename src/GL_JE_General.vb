' Posts, reposts and deletes posted general-ledger journal entries, and checks an entry before it
' is saved. It also writes the entry's detail lines and loads one entry into the grid. Click_Post
' branches on M_ACTION_1.Tag, which MyStatus sets from the status label. An Open entry goes to the
' first post procedure. A Posted entry is rewritten through Permission_Save, Insert_Detail and a
' header update, then passed to the second procedure with P3 = 1. Click_Post_Delete calls that
' same procedure with P3 = 0. Insert_Detail writes through the class-level Da(0), Ds and Tr, and
' Pagination refills the grid and menu state after navigation.
Imports CustomClass.CustomModule
Imports CustomClass.CustomForm
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Bitmap
Imports CrystalDecisions.CrystalReports.Engine
Imports Newtonsoft.Json
Imports System.Windows.Forms.TextBox
Imports Newtonsoft.Json.Linq

Partial Public Class GL_JE
    Inherits Form

#Region "Main Procedure"

#Region "Click"

    ''' <summary>
    ''' Each branch runs its checks in order (permission, locked period, status, and for repost the
    ''' save checks) and asks for confirmation before it writes anything; a True result from any
    ''' guard stops the click.
    ''' </summary>
    Sub Click_Post()

        Try
            Dim Exchange As Double

            ' MyStatus sets Tag to "POST" for Open entries and "RE-POST" for Posted ones; any tag
            ' other than "POST" falls into the repost branch.
            If M_ACTION_1.Tag = "POST" Then

                If MyPermission(FrmRep.FRM, Permission.POST, UCase(Me.Name)) Then Exit Sub

                If SysLockPeriod("journal entry", T_ID.Text.Trim, D_DATE.Value.Date) Then Exit Sub

                ' Requiring status Open for this id keeps the first post procedure away from
                ' entries that are already posted or that do not exist.
                If Exist("ame_gl_je", "var_status", {"var_status", "=", "Open", "AND", "int_jid", "=", T_ID.Text.Trim}, New String() {}, False) Then

                    ' On the post path the save checks run only after the status check and the
                    ' confirmation guard order shown here; a refusal leaves the entry untouched.
                    If Permission_Save() Then Exit Sub

                    If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS, {"journal entry", T_ID.Text.Trim}) Then

                        ' Call procedure
                        ExecuteProcedue("AME_PRO_POST_GL_JE_1", {"P1", T_ID.Text.Trim, "P2", UID})

                        MyLog(ModuleType.GL_JE, ActionType.POST, T_ID.Text.Trim)

                        Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_SUC, {"Post"})

                        ' Records the entry's position from INDEX_NUM in ARR_INDEX under the GL_JE
                        ' offset before B_N is clicked.
                        ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", T_ID.Text.Trim, "")

                        B_N.PerformClick()

                    End If

                End If

            Else

                If MyPermission(FrmRep.FRM, Permission.REPOST, UCase(Me.Name)) Then Exit Sub

                If SysLockPeriod("journal entry", T_ID.Text.Trim, D_DATE.Value.Date) Then Exit Sub

                If Permission_Save() Then Exit Sub

                ' Repost is allowed only while the stored status is Posted; an Open entry must go
                ' through the post branch instead.
                If Exist("ame_gl_je", "var_status", {"var_status", "=", "Posted", "AND", "int_jid", "=", T_ID.Text.Trim}, New String() {}, False) Then

                    If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_REV, {"journal entry", T_ID.Text.Trim}) Then

                        ' A rate of zero or below is stored as 1, so 0 becomes 1 while 1.25 stays
                        ' 1.25; this value goes to dou_rate in the header update that follows.
                        Exchange = If(ToDoubleNoRound(T_RATE1.Text.Trim) <= 0, 1, ToDoubleNoRound(T_RATE1.Text.Trim))

                        ' Detail rows are rewritten first, then the header is updated, and the
                        ' repost procedure is called last, so the header and lines hold the grid's
                        ' current values when it runs.
                        Insert_Detail(T_ID.Text.Trim)

                        ' Update exchange rate to the re-post file
                        UpdateTable("ame_gl_je", {"int_jid", "=", T_ID.Text.Trim}, {"var_modid", T_MOD.Text.Trim, "var_doctype", T_TYPE.Text.Trim, "var_docid", T_NUM.Text.Trim, "var_ref", T_REF.Text.Trim, "var_desc", T_REM.Text.Trim, "var_prefix", C_PREFIX.SelectedValue, "var_post", UID, "dat_post", Now, "dat_date", D_DATE.Value.Date.Add(Now.TimeOfDay), "dou_tamt", ToDouble(T_DR.T_1.Text.Trim, P_DEC_AMT_FOR), "dou_tnet", ToDouble(T_DR.T_1.Text.Trim, P_DEC_AMT_FOR), "var_acctype", "GL", "var_cur", T_CUR.Text.Trim, "dou_rate", Exchange, "dou_rate1", ToDouble(T_RATE2.Text.Trim, P_DEC_RATE_FOR), "dou_funamt", ToDouble(T_CR_FUN.T_1.Text.Trim, P_DEC_AMT_FOR), "dou_funnet", ToDouble(T_CR_FUN.T_1.Text.Trim, P_DEC_AMT_FOR)})

                        ' Call procedure
                        ExecuteProcedue("AME_PRO_POST_GL_JE_2", {"P1", T_ID.Text.Trim, "P2", UID, "P3", 1})

                        MyLog(ModuleType.GL_JE, ActionType.REPOST, T_ID.Text.Trim)

                        Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_SUC, {"Repost"})

                        ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", T_ID.Text.Trim, "")

                        B_N.PerformClick()

                    End If

                End If

            End If

        Catch ex As Exception
            ' Any exception raised by the guards, the writes or the procedures ends here as an
            ' error message, including one raised partway through the repost steps.
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, {ex.Message})
        End Try

    End Sub
    ''' <summary>
    ''' Runs the same procedure as repost but with P3 = 0, and it skips both Permission_Save and
    ''' Insert_Detail, so the grid is neither validated nor written.
    ''' </summary>
    Sub Click_Post_Delete()
        Try

            If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, UCase(Me.Name)) Then Exit Sub

            If SysLockPeriod("journal entry", T_ID.Text.Trim, D_DATE.Value.Date) Then Exit Sub

            ' Only an entry whose stored status is Posted can take this action.
            If Exist("ame_gl_je", "var_status", {"var_status", "=", "Posted", "AND", "int_jid", "=", T_ID.Text.Trim}, New String() {}, False) Then

                If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, {"journal entry", T_ID.Text.Trim}) Then

                    ExecuteProcedue("AME_PRO_POST_GL_JE_2", {"P1", T_ID.Text.Trim, "P2", UID, "P3", 0})

                    MyLog(ModuleType.GL_JE, ActionType.DELETE_POSTED, T_ID.Text.Trim)

                    Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_SUC, {"Delete Posted Transaction"})

                    ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", T_ID.Text.Trim, "")

                    B_N.PerformClick()

                End If

            End If

        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, {ex.Message})
        End Try

    End Sub

#End Region

#End Region

#Region "Sub Procedure"

    ''' <summary>
    ''' True means "refuse the save", and the first failing check returns at once. The checks run in
    ''' this order: prefix or edit permission, grid lines, currency, accounts, classes, balance, and
    ''' foreign currencies.
    ''' </summary>
    Function Permission_Save() As Boolean

        ' You can check permission to edit the document. Otherwise leave this as False

        If T_MOD.Text.Trim = "GL-JE" Then

            ' Check the prefix
            If InvalidComboBox(C_PREFIX, {"Number Prefix"}) Then Return True

        Else
            ' For module ids other than GL-JE, a user other than admin (compared in lower case)
            ' needs a role row in ame_user_per_oth for module MJE with tin_per1 = 1.
            If Not (UID.ToLower = "admin") Then
                Dim DtPer As DataTable = GetTable(
                "ame_user_per_oth T1 LEFT JOIN ame_user_role T2 ON T1.int_id = T2.int_id",
                "T1.int_id",
                Nothing,
                {
                    "T2.var_id", "=", UID, "AND",
                    "T1.var_modid", "=", "MJE", "AND",
                    "T1.tin_per1", "=", 1
                },
                Nothing,
                Nothing
            )
                ' No matching permission row means the edit is refused with a warning.
                If (DtPer.Rows.Count = 0) Then
                    Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_PER, {"Edit"})
                    Return True
                End If
            End If
        End If

        ' Grid with error
        If InvalidLineNumber(DGV, MyOperator.EqualZero) Then Return True

        ' Check the currency
        If InvalidTextBoxDatabase(T_CUR, {"Currency"}, "ame_mt_cur", "var_id",
                                  {"var_id", "=", T_CUR.Text.Trim}) Then
            Return True
        End If

        ' Check the account
        DGV.EndEdit()
        ' EndEdit commits a cell still being typed, so the checks below read its value and not the
        ' one held before the edit.
        DGV.Select()
        Dim DtAcc As DataTable = GetTable("ame_mt_acc", "var_id", Nothing, {"tin_inactive", "=", 0}, Nothing, Nothing)
        Dim DatCol(0) As DataColumn
        Dim Cell As DataGridViewCell
        With DtAcc
            ' Making var_id the primary key lets Rows.Find look up each grid account among the
            ' active accounts.
            DatCol(0) = DtAcc.Columns(0)
            .PrimaryKey = DatCol
        End With
        ' Picks the first non-new grid row whose account is not found among active accounts; an
        ' empty cell is looked up as "".
        Cell = (From Ro As DataGridViewRow In DGV.Rows.Cast(Of DataGridViewRow)()
                Where Ro.IsNewRow = False AndAlso DtAcc.Rows.Find(NullOK(Ro.Cells(C_ACC.Name).Value, "")) Is Nothing
                Select Ro.Cells(C_ACC.Name)).FirstOrDefault
        If Not IsNothing(Cell) Then
            Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INVALID, {"Account"})
            ' The offending cell becomes current so the user lands on the line to correct.
            DGV.CurrentCell = Cell
            Return True
        End If

        ' Class account check system setup

        DtAcc = GetTable("ame_mt_cla", "var_id", Nothing, {"tin_inactive", "=", 0}, Nothing, Nothing)
        With DtAcc
            DatCol(0) = DtAcc.Columns(0)
            .PrimaryKey = DatCol
        End With
        ' A class missing from the active class list is refused only when SysClass returns True
        ' for that value; other unknown classes pass.
        Cell = (From Ro As DataGridViewRow In DGV.Rows.Cast(Of DataGridViewRow)()
                Where Ro.IsNewRow = False AndAlso DtAcc.Rows.Find(NullOK(Ro.Cells(C_CLA.Name).Value)) Is Nothing AndAlso SysClass(NullOK(Ro.Cells(C_CLA.Name).Value))
                Select Ro.Cells(C_CLA.Name)).FirstOrDefault
        ' The first line whose class is not an active class, and is typed or required, is refused.
        If Not IsNothing(Cell) Then
            If SysClass(NullOK(Cell.Value)) Then
                Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INVALID, {"Class"})
                DGV.CurrentCell = Cell
                Return True
            End If
        End If

        ' Balance checking

        Dim DrTotal As Double
        Dim CrTotal As Double
        DrTotal = ToDouble(T_DR.T_1.Text.Trim, P_DEC_AMT_FOR)
        CrTotal = ToDouble(T_CR.T_1.Text.Trim, P_DEC_AMT_FOR)
        ' Totals are compared after rounding to P_DEC_AMT_FOR. Debit 100.00 against credit 99.99
        ' leaves 0.01 and is refused, while a residue such as 1E-12 rounds to 0 and passes. Two
        ' zero totals are refused with their own warning.
        If DrTotal = 0 And CrTotal = 0 Then
            Loading_Message(MSG_TYPE.WAR, MSG_KEY.ZERO_AMT, New String() {})
            Return True
        ElseIf ToDouble(DrTotal - CrTotal, P_DEC_AMT_FOR) <> 0 Then
            MsgBox("The transaction is not in balance. Please make sure the total amount in the debit column equals the total amount in the credit column.", MsgBoxStyle.Exclamation, AppMsg)
            Return True
        End If

        ' Multi currency checking

        Dim ListAccID As Object() = (From Ro As DataGridViewRow In DGV.Rows.Cast(Of DataGridViewRow)()
                                 Where Not Ro.IsNewRow AndAlso Not String.IsNullOrEmpty(Ro.Cells(C_ACC.Name).Value)
                                 Select Ro.Cells(C_ACC.Name).Value).ToArray
        ' Counts the distinct currencies of active grid accounts that differ from T_DR_FUN.T_2.
        ' USD plus the home currency yields one row and is allowed. USD plus EUR yields two rows
        ' and is refused.
        If ListAccID.Length > 0 Then

            Dim DtMulCur As DataTable = GetTable("ame_mt_acc T1",
                                                 "UPPER(COALESCE(T1.var_cur, '')) AS `var_cur`",
                                                 Nothing,
                                                 {"var_cur", "<>", T_DR_FUN.T_2.Text.Trim, "AND", "COALESCE(T1.tin_inactive, 0)", "=", 0, "AND", "T1.var_id", "IN", ListAccID},
                                                 Nothing,
                                                 "COALESCE(T1.var_cur, '')")
            If DtMulCur.Rows.Count > 1 Then
                MsgBox("Only one foreign currency is allowed per journal entry." & vbCrLf & "The currency of the selected accounts must be the same currency or your home currency.", MsgBoxStyle.Exclamation, AppMsg)
                Return True
            End If

        End If

        Return False

    End Function
    ''' <summary>
    ''' Rebuilds Ds.Tables(0) from the grid and sends it through Da(0). The select command is bound
    ''' to the shared transaction Tr, and the command builder supplies the change commands.
    ''' </summary>
    Sub Insert_Detail(ByVal Num As Integer)

        Calculate_Detail_Again()

        With Da(0).SelectCommand
            .Transaction = Tr
        End With
        Dim Builder As New MySqlCommandBuilder(Da(0))
        ' A row that fails to insert throws, so the caller reports the error instead of success.
        Da(0).ContinueUpdateOnError = False

        ' For GL-JE the stored lines are deleted and every row is inserted afresh. Other module
        ' ids keep the stored lines and send the grid rows as updates.
        If T_MOD.Text.Trim = "GL-JE" Then

            ' Delete detail
            DeleteTable("ame_gl_je_det", {"int_jid", "=", Num})
            ' Clearing the in-memory table matters too: the rows added afterwards are in the Added
            ' state, so Update issues inserts for them.
            Ds.Tables(0).Rows.Clear()

            ' Insert detail ' Need to insert rounding difference to the last line
            Dim ListEach = From Row As DataGridViewRow In DGV.Rows.Cast(Of DataGridViewRow)()
                           Where Row.IsNewRow = False
                           Select Row
            ListEach.ToList.ForEach(Sub(Row) Add_Detail(Num, Row))

            If DGV.RowCount > 1 And T_RND1.Text.Trim <> 0 Then

                ' The rounding line takes the date and description of the last line and the next
                ' line number.
                Dim LineRow As DataGridViewRow = ListEach.Last
                Dim LineAccount As String = ""

                ' Calculate the rounding account
                Dim DtRndAcc As DataTable = GetProcedure("AME_LOAD_DEF_ACC", {"P1", "GAINLOSS-ROU"}).Tables(0)
                ' With no default account returned for GAINLOSS-ROU, the rounding line is written
                ' with an empty account.
                If DtRndAcc.Rows.Count > 0 Then
                    LineAccount = DtRndAcc(0)(0)
                End If

                ' If it is the gain/loss value o positive, find the gain account. If it is the negative value, the loss account
                If ToDouble(T_RND1.Text.Trim) > 0 Then

                    ' Credit account
                    Ds.Tables(0).Rows.Add(Num,
                                          LineRow.Index + 2,
                                          LineAccount,
                                          ToDateTime(LineRow.Cells(C_DAT.Name).Value),
                                          LineRow.Cells(C_DESC.Name).Value,
                                          "Rounding Difference",
                                          "Cr",
                                          0,
                                          -ToDouble(T_RND1.Text.Trim, P_DEC_AMT_FOR))

                ElseIf ToDouble(T_RND1.Text.Trim, P_DEC_AMT_FOR) < 0 Then

                    ' Debit account
                    Ds.Tables(0).Rows.Add(Num,
                                          LineRow.Index + 2,
                                          LineAccount,
                                          ToDateTime(LineRow.Cells(C_DAT.Name).Value),
                                          LineRow.Cells(C_DESC.Name).Value,
                                          "Rounding Difference",
                                          "Dr",
                                          0,
                                          -ToDouble(T_RND1.Text.Trim, P_DEC_AMT_FOR))

                End If

            End If

        Else

            ' In this branch nothing is deleted first; the rebuilt rows must match stored lines
            ' for the updates below to reach them.
            Dim Debit As Double = 0
            Dim Credit As Double = 0
            Dim DebitFun As Double = 0
            Dim CreditFun As Double = 0

            ' Insert detail ' Need to insert rounding difference to the last line

            Ds.Tables(0).Rows.Clear()
            ' Sum total amount before Insert If need the case of work plan, be sure that we already get the value from the textbox which maybe lost focus

            Dim ListEach = From Row As DataGridViewRow In DGV.Rows.Cast(Of DataGridViewRow)()
                           Where Row.IsNewRow = False
                           Select Row

            ListEach.ToList.ForEach(Sub(Row) Add_Detail(Num, Row))

            ' Then insert the detail to the temp file

            Ds.Tables(0).AcceptChanges()

            ' AcceptChanges followed by SetModified turns every grid row into an update. The
            ' rounding row added after this stays Added and is inserted.
            Ds.Tables(0).Rows.Cast(Of DataRow)().ToList.ForEach(Sub(Row) Row.SetModified())

            ' Same rounding step as the GL-JE branch, but it is driven by T_RND2 instead of
            ' T_RND1.
            If DGV.RowCount > 1 And T_RND2.Text.Trim <> 0 Then

                Dim LineRow As DataGridViewRow = ListEach.Last
                Dim LineAccount As String = ""

                ' Calculate the rounding account
                Dim DtRndAcc As DataTable = GetProcedure("AME_LOAD_DEF_ACC", {"P1", "GAINLOSS-ROU"}).Tables(0)
                If DtRndAcc.Rows.Count > 0 Then
                    LineAccount = DtRndAcc(0)(0)
                End If

                ' If it is the gain/loss value o positive, find the gain account. If it is the negative value, the loss account
                If ToDouble(T_RND2.Text.Trim) > 0 Then

                    ' Credit account
                    Ds.Tables(0).Rows.Add(Num,
                                          LineRow.Index + 2,
                                          LineAccount,
                                          ToDateTime(LineRow.Cells(C_DAT.Name).Value),
                                          LineRow.Cells(C_DESC.Name).Value,
                                          "Rounding Difference",
                                          "Cr",
                                          0,
                                          -ToDouble(T_RND2.Text.Trim, P_DEC_AMT_FOR))

                ElseIf ToDouble(T_RND2.Text.Trim, P_DEC_AMT_FOR) < 0 Then

                    ' Debit account
                    Ds.Tables(0).Rows.Add(Num,
                                          LineRow.Index + 2,
                                          LineAccount,
                                          ToDateTime(LineRow.Cells(C_DAT.Name).Value),
                                          LineRow.Cells(C_DESC.Name).Value,
                                          "Rounding Difference",
                                          "Dr",
                                          0,
                                          -ToDouble(T_RND2.Text.Trim, P_DEC_AMT_FOR))

                End If

            End If

        End If

        Builder.GetInsertCommand()
        ' Update sends each row according to its state: inserts for Added rows and updates for
        ' Modified ones.
        Da(0).Update(Ds.Tables(0))
        Da(0).ContinueUpdateOnError = False
    End Sub

    ''' <summary>
    ''' One grid line as a row of ame_gl_je_det, with the amounts signed: debit positive, credit
    ''' negative.
    ''' </summary>
    Sub Add_Detail(ByVal Num As Integer, ByVal Row As DataGridViewRow)
        ' The line number is the grid index plus one, and each amount is debit minus credit. A
        ' debit of 100 gives 100 and a credit of 40 gives -40. Foreign cells 5/6 round to
        ' P_DEC_AMT_FOR, and functional cells 9/10 round to P_DEC_AMT_FUN.
        Ds.Tables(0).Rows.Add(Num, Row.Index + 1, Row.Cells(C_ACC.Name).Value, ToDateTime(Row.Cells(C_DAT.Name).Value),
                              Row.Cells(C_DESC.Name).Value, Row.Cells("Remark").Value, Row.Cells(3).Value,
                              ToDouble(Row.Cells(5).Value, P_DEC_AMT_FOR) - ToDouble(Row.Cells(6).Value, P_DEC_AMT_FOR),
                              ToDouble(Row.Cells(9).Value, P_DEC_AMT_FUN) - ToDouble(Row.Cells(10).Value, P_DEC_AMT_FUN),
                              Row.Cells(C_CLA.Name).Value)
    End Sub

#Region "Pagination"


    ''' <summary>
    ''' The grid is always cleared and the attachment path is always set, but rows, menu state and
    ''' totals are refreshed only when the entry id exists.
    ''' </summary>
    Sub Pagination(ByVal Num As String)

        ' Clear transaction detail 

        DGV.Rows.Clear()

        If Exist("ame_gl_je", "int_jid", {"int_jid", "=", Num}, New String() {}, False) Then

            ' Load detail

            Dim Ds As DataSet = GetProcedure("AME_PRO_LOAD_DETAIL", {"P1", "GL-JE", "P2", "", "P3", Num})
            ' Each result row is added by position, so the procedure's column order must match the
            ' grid's column order. This local Ds is separate from the class-level Ds that
            ' Insert_Detail uses.
            Ds.Tables(0).Rows.Cast(Of DataRow)().ToList.ForEach(Sub(ro) DGV.Rows.Add(ro.ItemArray))

            M_SAVE.Tag = "SAVE"
            BTN_GRID.Visible = False

            ' Disable the transaction detail
            Enable(True)

            MyCurrency(3)
            MyStatus()
            Calculate_Master()

        End If

        ' Set attach file
        MyAttachFile("GL_JE\" & T_ID.Text.Trim, "", M_ATTACH)

    End Sub

#End Region

#Region "Other"

    ''' <summary>
    ''' Every menu item is disabled first and then re-enabled by status. Save and Delete open only
    ''' for Open entries, M_ACTION_2 only for Posted ones, and any other status leaves all items
    ''' disabled with the previous Tag kept.
    ''' </summary>
    Sub MyStatus()

        Dim MySta As String

        EnableCtrl(False, M_SAVE, M_DELETE, M_PRINT, M_COPY,
                   M_COPY_1, M_COPY_2, M_ACTION, M_ACTION_1,
                   M_ACTION_2, M_ATTACH)

        ' Status menu
        MySta = L_STATUS.Text.ToUpper
        Select Case MySta

            Case "OPEN"
                EnableCtrl(True, M_SAVE, M_DELETE, M_COPY, M_COPY_1,
                                       M_COPY_2, M_ACTION, M_ACTION_1, M_PRINT, M_ATTACH)
                ' Change title in menu
                M_ACTION_1.Text = "Post"
                M_ACTION_1.Tag = "POST"

            Case "POSTED"
                EnableCtrl(True, M_COPY, M_COPY_1, M_ACTION,
                           M_ACTION_1, M_ACTION_2, M_PRINT, M_ATTACH)
                ' Change title in menu
                M_ACTION_1.Text = "Repost"
                M_ACTION_1.Tag = "RE-POST"

        End Select

        ' Prefix disabled
        C_PREFIX.Enabled = False

    End Sub
    ''' <summary>
    ''' Only prefix rows for the current module id are listed. CopyToDataTable throws when none
    ''' match, and the user's default for GL-JE is then selected.
    ''' </summary>
    Sub Prefix()

        Dim Dt As DataTable = GetProcedure("AME_PRO_SYS_PREFIX_CUSTOM", New Object() {}).Tables(0)
        C_PREFIX.DataSource = (From Ro As DataRow In Dt.Rows()
                               Where Ro.Field(Of String)("Module Id") = T_MOD.Text.Trim).CopyToDataTable
        C_PREFIX.DisplayMember = "Format"
        C_PREFIX.ValueMember = "Module Id"
        C_PREFIX.SelectedValue = GetFunction("AME_FUN_PREFIX_CUSTOM_DEF", {"P1", UID, "P2", "GL-JE"})

    End Sub

    ''' <summary>
    ''' Reloads the same filtered prefix list but puts back the text shown before the reload, then
    ''' selects it all.
    ''' </summary>
    Sub Prefix_Refresh(ByVal Cmb As ComboBox)
        Dim Dt As DataTable = GetProcedure("AME_PRO_SYS_PREFIX_CUSTOM", New Object() {}).Tables(0)
        Dim P_Type As String = Cmb.Text.Trim
        Cmb.DataSource = (From Ro As DataRow In Dt.Rows()
                          Where Ro.Field(Of String)("Module Id") = T_MOD.Text.Trim).CopyToDataTable
        Cmb.DisplayMember = "Format"
        Cmb.ValueMember = "Module Id"
        Cmb.Text = P_Type
        Cmb.SelectAll()
    End Sub

#End Region

#End Region

End Class
