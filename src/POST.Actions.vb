Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CustomClass.CustomModule
Imports CustomClass.Cryptography
Imports Rep1
Imports System.Drawing.Printing
Imports MySql.Data.MySqlClient

Partial Public Class POST
    Inherits Form
    ''' <summary>
    ''' Applies one action (post, repost or delete posted) to every checked row of DGV, for the
    ''' document type chosen in C_TYPE. Rows run one at a time in grid order, each through its own
    ''' checks, so a stop partway leaves the earlier rows already done and the later rows untried.
    ''' </summary>
    Public Sub Click_Action(ByVal AT As Action)
        ' With no data bound there are no rows to read, so the method leaves before the focus
        ' calls at the end.
        If IsNothing(DGV.DataSource) Then
            Exit Sub
        End If
        ' Commits a pending cell edit so that a check box the user has just ticked already holds
        ' its new value when the checked rows are read below.
        DGV.EndEdit()
        DGV.Select()
        ' Set when a row check stops the batch. It wins over SM: LoadSysPost runs again and no
        ' success message is shown, even if earlier rows went through.
        Dim Stopped As Boolean = False
        ' Set once any row reaches its stored procedure; the success message depends on it.
        Dim SM As Boolean = False
        ' MID is set only inside the Count check, so it is read only when at least one row is
        ' checked. Its value picks exactly one branch of the ElseIf chain below, or none.
        Dim MID As String
        ' Column 0 holds the selection check box, and only rows whose value equals True are acted
        ' on. The list keeps grid order, and its last row later picks the entry passed to the open
        ' child form.
        Dim GRD As List(Of DataGridViewRow) = DGV.Rows.Cast(Of DataGridViewRow).Where(Function(row) row.Cells(0).Value = True).ToList
        ' With nothing checked, no type branch runs and the method only brings this screen
        ' forward.
        If GRD.Count > 0 Then
            ' Trimmed and upper-cased so the codes below match whatever the combo text holds. A
            ' code not listed below does nothing and shows no message.
            MID = C_TYPE.Text.Trim.ToUpper
            ' Every type branch has the same shape: a permission check, then for each row a status
            ' lookup, a period lock, checks for that type, the stored procedure and a log entry.
            ' After that the open child form for the type is refreshed.
            If MID = "AP-IN" Then
                ' Only Post, Repost and DELETE have a case. Any other Action value touches no row
                ' and leaves SM and Stopped False, so nothing is shown, but the child refresh
                ' after the Select Case still runs.
                Select Case AT
                    Case Action.Post
                        ' A True result ends the whole method before any row is read, so there is
                        ' no reload, no message and no child refresh.
                        If MyPermission(FrmRep.FRM, Permission.POST, "AP_IN") = True Then : Exit Sub : End If
                        ' Each row's status is read from the table when the row is reached, not
                        ' taken from the grid. An entry whose status changed after the list was
                        ' loaded is judged by its current status.
                        For Each row As DataGridViewRow In GRD
                            ' The status filter keeps a row from being posted twice from this
                            ' screen. A row that is not Open, or no longer exists, returns no rows
                            ' and is skipped without a message, so a Post over mixed rows acts
                            ' only on the Open ones.
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_in", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            ' Only the first returned row is read. DATE() has already removed the
                            ' time, so the period lock receives the entry's date without its time
                            ' of day.
                            If EntryPeriod.Rows.Count > 0 Then
                                ' A locked period stops the batch at this row. Rows before it stay
                                ' posted and rows after it are not tried.
                                If SysLockPeriod("purchase", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Purchases check stock on post through this function rather than
                                ' SysNegativeMsg. An empty result means nothing to report, and a
                                ' non-empty one is read as text;flag, so it must hold a ';' for
                                ' NEG(1) to exist.
                                Dim ItemNegative As String = GetFunction("AME_FUN_ITEM_NEG", "P1", "AP-IN", "P2", row.Cells("Entry No").Value, "P3", "PURCHASE_SAVE_POST")
                                If ItemNegative <> "" Then
                                    Dim NEG() = ItemNegative.Split(";")
                                    ' Flag "0" blocks the row outright. Any other flag lets the
                                    ' user choose, and answering No stops the batch in the same
                                    ' way.
                                    If NEG(1) = "0" Then
                                        ' In the Yes/No question below, "Do you want to continue?"
                                        ' is appended straight after NEG(0) with no separator.
                                        ' Answering Yes falls through to the procedure call for
                                        ' this row.
                                        MsgBox(NEG(0), MsgBoxStyle.Exclamation, AppMsg) : Stopped = True : Exit For
                                    ElseIf MsgBox(NEG(0) & "Do you want to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, AppMsg) = MsgBoxResult.No Then : Stopped = True : Exit For
                                    End If
                                End If
                                ' Reached only after every check above has passed for this row.
                                ' The log call follows it, so only rows sent to the procedure are
                                ' logged.
                                ExecuteProcedue("AME_PRO_POST_AP_IN_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1, "P7", -1)
                                MyLog(ModuleType.AP_IN, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    ' Repost acts only on Posted rows and repeats only the period-lock check; the
                    ' stock and linked-document checks are not run again here.
                    Case Action.Repost
                        ' Repost is gated by its own permission, separate from POST, so a user who
                        ' may post can still be refused here. A refusal ends the method before any
                        ' row is read.
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AP_IN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Only Posted entries match, so an Open entry checked in the same
                            ' batch is skipped silently. A repost over mixed rows acts only on the
                            ' posted ones.
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_in", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("purchase", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' The same _2 procedure serves both repost and delete posted, and
                                ' P3 picks between them: 1 here and 0 under DELETE.
                                ExecuteProcedue("AME_PRO_POST_AP_IN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.AP_IN, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        ' The permission check comes before the confirmation, so a refused user is
                        ' never asked, and nothing further runs, not even the child refresh.
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AP_IN") = True Then : Exit Sub : End If
                        ' Confirmation is asked once for the whole batch, before any row is read.
                        ' Declining touches nothing, shows no message and skips the reload, but
                        ' the child refresh below still runs.
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            ' After the single confirmation, each row is still looked up and
                            ' checked on its own, and the question is not asked again per row.
                            For Each row As DataGridViewRow In GRD
                                ' COALESCE turns a null type or currency into '', so the string
                                ' comparison and the currency passed below never receive DBNull.
                                Dim EntryPeriod As DataTable = GetTable("ame_ap_in", "COALESCE(var_type, '') AS `var_type`, DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    ' The lock check comes first, so a locked entry stops the
                                    ' batch even when it also has linked documents, and
                                    ' MyLinkedTransaction is never called for it.
                                    If SysLockPeriod("purchase", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' A document that other documents are linked to stops the
                                    ' batch before anything is reversed.
                                    If MyLinkedTransaction("AP-IN", row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ' Only "Purchase Inventory" documents get the stock check on
                                    ' reversal; other purchase types skip it.
                                    If EntryPeriod(0)("var_type") = "Purchase Inventory" Then
                                        ' The stock check runs in "DELETEPOST" mode here, after
                                        ' the linked check and before anything is reversed, so a
                                        ' True result leaves this purchase posted.
                                        If SysNegativeMsg("AP-IN", row.Cells("Entry No").Value, "DELETEPOST") = True Then : Stopped = True : Exit For : End If
                                    End If
                                    ExecuteProcedue("AME_PRO_POST_AP_IN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    ' The payment status is recomputed for this document after the
                                    ' reversal, in its own currency, or with '' when it has none.
                                    ExecuteProcedue("AME_PRO_UPDATE_PMT_STATUS", "P1", "AP-IN", "P2", row.Cells("Entry No").Value, "P3", EntryPeriod(0)("var_cur"))
                                    ' The log entry follows both procedure calls, so a row is
                                    ' logged only when the reversal and the payment-status update
                                    ' have both returned.
                                    MyLog(ModuleType.AP_IN, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                ' Runs after the Select Case whatever the outcome, including a batch stopped by
                ' Exit For or a declined confirmation. Nothing happens when GetChild returns no
                ' form.
                Dim Child As Form = GetChild("AP_IN", "AP_IN")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib1.AP_IN)
                        ' MdiParent is set before Show, so the child opens inside the frame F
                        ' rather than as a separate window.
                        .MdiParent = F
                        .Show()
                        ' Uses the last checked row, not the last row actually processed. GRD
                        ' cannot be empty here because of the Count check above, so GRD.Count - 1
                        ' is at least 0.
                        ARR_INDEX(OFFSET.AP_IN) = INDEX_NUM("ame_ap_in", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        ' Runs the child's B_N handler as if the user had clicked it, after the
                        ' index has been stored.
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AP-RET" Then
                Select Case AT
                    Case Action.Post
                        ' The permission key "AP_RET" uses an underscore where the branch code
                        ' "AP-RET" uses a hyphen. The same pattern holds for every type below
                        ' except POS sales.
                        If MyPermission(FrmRep.FRM, Permission.POST, "AP_RET") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_ret", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Returns lock under "purchase return", a category separate from
                                ' the "purchase" used for AP-IN.
                                If SysLockPeriod("purchase return", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Purchase returns use SysNegativeMsg on post, and a True result
                                ' stops the batch before the procedure runs for this row.
                                If SysNegativeMsg("AP-RET", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ' Returns pass the same five -1 values, P3 to P7, that purchases
                                ' pass.
                                ExecuteProcedue("AME_PRO_POST_AP_RET_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1, "P7", -1)
                                MyLog(ModuleType.AP_RET, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AP_RET") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_ret", "DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Repost of a return checks only the period lock. The stock check
                                ' run on post is not repeated before the _2 procedure.
                                If SysLockPeriod("purchase return", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_AP_RET_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.AP_RET, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AP_RET") = True Then : Exit Sub : End If
                        ' For returns the confirmation again covers the whole batch. After it,
                        ' each row goes through the lock, the linked-document check, the reversal
                        ' and then the payment-status update, in that order.
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ap_ret", "DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("purchase return", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' A return with linked documents stops the batch before its
                                    ' posting is undone.
                                    If MyLinkedTransaction("AP-RET", row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ' Returns have no stock check before reversal, so a locked
                                    ' period or linked documents are the only things that can stop
                                    ' this case.
                                    ExecuteProcedue("AME_PRO_POST_AP_RET_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    ' Purchase returns also get a payment-status update after
                                    ' reversal, in the currency read by the lookup above.
                                    ExecuteProcedue("AME_PRO_UPDATE_PMT_STATUS", "P1", "AP-RET", "P2", row.Cells("Entry No").Value, "P3", EntryPeriod(0)("var_cur"))
                                    MyLog(ModuleType.AP_RET, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AP_RET", "AP_RET")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib1.AP_RET)
                        .MdiParent = F
                        .Show()
                        ' The index is looked up in ame_ap_ret, the table the rows were read from,
                        ' and stored in the AP_RET slot of ARR_INDEX before the child's B_N is
                        ' clicked.
                        ARR_INDEX(OFFSET.AP_RET) = INDEX_NUM("ame_ap_ret", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AP-DN" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "AP_DN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Debit notes are read from ame_ap_dn and lock under "debit note". As
                            ' in every Post case, only Open entries match.
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_dn", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("debit note", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Debit notes run the stock check on post, as purchase returns do.
                                If SysNegativeMsg("AP-DN", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ' Debit notes pass seven parameters, P3 to P7 all -1, the same
                                ' shape as purchases and returns.
                                ExecuteProcedue("AME_PRO_POST_AP_DN_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1, "P7", -1)
                                MyLog(ModuleType.AP_DN, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AP_DN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_dn", "DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Repost of a debit note runs no stock check, although post does,
                                ' so only the period lock can stop it here.
                                If SysLockPeriod("debit note", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_AP_DN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.AP_DN, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AP_DN") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ap_dn", "DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("debit note", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' The linked check is the last stop before reversal. Once it
                                    ' passes, only the procedure call and the log entry remain for
                                    ' this debit note.
                                    If MyLinkedTransaction("AP-DN", row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ' Debit notes get no payment-status update and no stock check
                                    ' on reversal, unlike purchases and purchase returns.
                                    ExecuteProcedue("AME_PRO_POST_AP_DN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.AP_DN, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AP_DN", "AP_DN")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib1.AP_DN)
                        .MdiParent = F
                        .Show()
                        ' If the checked rows are entries A, B and C in grid order and the batch
                        ' stops at B, the child still opens on C, which was never tried.
                        ARR_INDEX(OFFSET.AP_DN) = INDEX_NUM("ame_ap_dn", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AP-PY" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "AP_PY") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Supplier payments are read from ame_ap_py and lock under "payment",
                            ' and the period lock is the only check that can stop a payment post.
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_py", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("payment", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Supplier payments pass only P3 and P4 besides the entry and
                                ' user, and they have no stock check.
                                ExecuteProcedue("AME_PRO_POST_AP_PY_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1)
                                MyLog(ModuleType.AP_PY, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AP_PY") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_py", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Only the lock check comes before the repost call, so a posted
                                ' payment outside a locked period is reposted unless the call
                                ' throws.
                                If SysLockPeriod("payment", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_AP_PY_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.AP_PY, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AP_PY") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                ' The payment lookup reads only the date. Unlike purchases and
                                ' returns, no payment-status update follows this reversal.
                                Dim EntryPeriod As DataTable = GetTable("ame_ap_py", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("payment", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' A payment with linked documents stops the batch before its
                                    ' posting is undone.
                                    If MyLinkedTransaction("AP-PY", row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_AP_PY_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.AP_PY, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AP_PY", "AP_PY")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib1.AP_PY)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AP_PY) = INDEX_NUM("ame_ap_py", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AP-RF" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "AP_RF") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Supplier refunds are read from ame_ap_rf and lock under "receive
                            ' refund", and the lock is the only check on post.
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_rf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("receive refund", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Supplier and customer refunds share AME_PRO_POST_REFUND_1, and
                                ' P5 tells them apart: 0 here and 1 under AR-RF.
                                ExecuteProcedue("AME_PRO_POST_REFUND_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", 0)
                                MyLog(ModuleType.AP_RF, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AP_RF") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ap_rf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Repost of a supplier refund checks only the period lock before
                                ' the shared reversal procedure.
                                If SysLockPeriod("receive refund", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' The shared refund reversal is told the type in P4, "AP-RF" here.
                                ' P3 is 1 for repost and 0 for delete posted.
                                ExecuteProcedue("AME_PRO_POST_REFUND_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1, "P4", "AP-RF")
                                MyLog(ModuleType.AP_RF, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AP_RF") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ap_rf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    ' Refund reversal in this branch checks only the period lock,
                                    ' with no linked-document check.
                                    If SysLockPeriod("receive refund", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_REFUND_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0, "P4", "AP-RF")
                                    MyLog(ModuleType.AP_RF, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AP_RF", "AP_RF")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib1.AP_RF)
                        .MdiParent = F
                        .Show()
                        ' The AP_RF slot of ARR_INDEX receives the position in ame_ap_rf of the
                        ' last checked refund.
                        ARR_INDEX(OFFSET.AP_RF) = INDEX_NUM("ame_ap_rf", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AR-IN" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "AR_IN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Sales are read from ame_ar_in and lock under "sales". On post the
                            ' lock is checked before stock, so a locked entry never reaches
                            ' SysNegativeMsg.
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_in", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("sales", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Sales check stock on post. Reversing a posted sale runs the
                                ' linked-document check but no stock check.
                                If SysNegativeMsg("AR-IN", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ' Sales pass four -1 values, P3 to P6, one fewer than purchases
                                ' and returns.
                                ExecuteProcedue("AME_PRO_POST_AR_IN_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1)
                                MyLog(ModuleType.AR_IN, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AR_IN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_in", "DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Repost of a sale checks only the lock, and the stock check done
                                ' on post is not repeated.
                                If SysLockPeriod("sales", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_AR_IN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.AR_IN, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AR_IN") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ar_in", "DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("sales", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    If MyLinkedTransaction("AR-IN", row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_AR_IN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    ' Sales get a payment-status update after reversal in the
                                    ' invoice currency, or with '' when there is none.
                                    ExecuteProcedue("AME_PRO_UPDATE_PMT_STATUS", "P1", "AR-IN", "P2", row.Cells("Entry No").Value, "P3", EntryPeriod(0)("var_cur"))
                                    MyLog(ModuleType.AR_IN, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AR_IN", "AR_IN")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib2.AR_IN)
                        .MdiParent = F
                        .Show()
                        ' The AR_IN child comes from Lib2, like the other customer-side forms
                        ' here, while the purchase-side forms above come from Lib1.
                        ARR_INDEX(OFFSET.AR_IN) = INDEX_NUM("ame_ar_in", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AR-RET" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "AR_RET") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Sales returns are read from ame_ar_ret and lock under "sales
                            ' return".
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_ret", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("sales return", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Sales returns have no stock check on post. The check runs only
                                ' when a posted "General Item Sale" return is reversed.
                                ExecuteProcedue("AME_PRO_POST_AR_RET_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1, "P7", -1)
                                MyLog(ModuleType.AR_RET, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AR_RET") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_ret", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Repost of a sales return checks only the period lock before the
                                ' _2 procedure runs with P3 = 1.
                                If SysLockPeriod("sales return", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_AR_RET_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.AR_RET, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AR_RET") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                ' var_type is fetched here only for the stock decision below. The
                                ' post and repost lookups of sales returns read just the date.
                                Dim EntryPeriod As DataTable = GetTable("ame_ar_ret", "COALESCE(var_type, '') AS `var_type`, DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("sales return", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    If MyLinkedTransaction("AR-RET", row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ' Only returns of type "General Item Sale" go through the
                                    ' stock check on reversal; var_type is '' when null, so a null
                                    ' type skips it.
                                    If EntryPeriod(0)("var_type") = "General Item Sale" Then
                                        ' A True result stops the batch with this return still
                                        ' posted, because the reversal on the following lines has
                                        ' not run yet.
                                        If SysNegativeMsg("AR-RET", row.Cells("Entry No").Value, "DELETEPOST") = True Then : Stopped = True : Exit For : End If
                                    End If
                                    ExecuteProcedue("AME_PRO_POST_AR_RET_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    ' The payment-status update follows the reversal for sales
                                    ' returns, as it does for sales.
                                    ExecuteProcedue("AME_PRO_UPDATE_PMT_STATUS", "P1", "AR-RET", "P2", row.Cells("Entry No").Value, "P3", EntryPeriod(0)("var_cur"))
                                    MyLog(ModuleType.AR_RET, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AR_RET", "AR_RET")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib2.AR_RET)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AR_RET) = INDEX_NUM("ame_ar_ret", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AR-CN" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "AR_CN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Credit notes are read from ame_ar_cn and lock under "credit note".
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_cn", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Credit notes have no stock check on post.
                                If SysLockPeriod("credit note", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Credit notes pass five -1 values, P3 to P7, as purchases do.
                                ExecuteProcedue("AME_PRO_POST_AR_CN_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1, "P7", -1)
                                MyLog(ModuleType.AR_CN, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AR_CN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_cn", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Repost of a credit note checks only the period lock before the
                                ' _2 procedure runs with P3 = 1.
                                If SysLockPeriod("credit note", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_AR_CN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.AR_CN, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AR_CN") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                ' var_type comes back as '' when null, so a credit note with no
                                ' type skips the stock check below.
                                Dim EntryPeriod As DataTable = GetTable("ame_ar_cn", "COALESCE(var_type, '') AS `var_type`, DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("credit note", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    If MyLinkedTransaction("AR-CN", row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ' Only credit notes of type "General Item Sale" get the stock
                                    ' check on reversal.
                                    If EntryPeriod(0)("var_type") = "General Item Sale" Then
                                        ' For a "General Item Sale" credit note, a True result
                                        ' stops the batch after the lock and linked checks have
                                        ' already passed for this row.
                                        If SysNegativeMsg("AR-CN", row.Cells("Entry No").Value, "DELETEPOST") = True Then : Stopped = True : Exit For : End If
                                    End If
                                    ' Credit notes get no payment-status update after reversal.
                                    ExecuteProcedue("AME_PRO_POST_AR_CN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.AR_CN, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AR_CN", "AR_CN")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib2.AR_CN)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AR_CN) = INDEX_NUM("ame_ar_cn", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AR-PY" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "AR_PY") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Receipts are read from ame_ar_py and lock under "receipt".
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_py", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Receipts pass only P3 and P4 besides the entry and user, and
                                ' they have no stock check.
                                If SysLockPeriod("receipt", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_AR_PY_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1)
                                MyLog(ModuleType.AR_PY, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AR_PY") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_py", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("receipt", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Receipts are reposted after only the period-lock check.
                                ExecuteProcedue("AME_PRO_POST_AR_PY_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.AR_PY, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AR_PY") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ar_py", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("receipt", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' A receipt with linked documents stops the batch before its
                                    ' posting is undone.
                                    If MyLinkedTransaction("AR-PY", row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_AR_PY_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.AR_PY, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AR_PY", "AR_PY")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib2.AR_PY)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AR_PY) = INDEX_NUM("ame_ar_py", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "AR-RF" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "AR_RF") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Customer refunds lock under "pay refund", where supplier refunds use
                            ' "receive refund". The lock is again the only check on post.
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_rf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("pay refund", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' P5 = 1 marks the customer side of the shared refund procedure.
                                ExecuteProcedue("AME_PRO_POST_REFUND_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", 1)
                                MyLog(ModuleType.AR_RF, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AR_RF") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ar_rf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("pay refund", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' P4 = "AR-RF" tells the shared reversal procedure which refund
                                ' table the entry belongs to.
                                ExecuteProcedue("AME_PRO_POST_REFUND_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1, "P4", "AR-RF")
                                MyLog(ModuleType.AR_RF, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AR_RF") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ar_rf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    ' Customer refund reversal checks only the period lock, as on
                                    ' the supplier side, with no linked-document check.
                                    If SysLockPeriod("pay refund", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_REFUND_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0, "P4", "AR-RF")
                                    MyLog(ModuleType.AR_RF, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AR_RF", "AR_RF")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib2.AR_RF)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AR_RF) = INDEX_NUM("ame_ar_rf", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "IC-TF" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "IC_TF") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Transfers are read from ame_ic_tf and lock under "inventory
                            ' transfer".
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_tf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("inventory transfer", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Transfers check stock both on post and on delete posted.
                                If SysNegativeMsg("IC-TF", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ' Transfers pass three -1 values, P3 to P5.
                                ExecuteProcedue("AME_PRO_POST_IC_TF_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1)
                                MyLog(ModuleType.IC_TF, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "IC_TF") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_tf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Repost checks only the lock, so the stock check done on post and
                                ' on delete posted is skipped here.
                                If SysLockPeriod("inventory transfer", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_IC_TF_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.IC_TF, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "IC_TF") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ic_tf", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("inventory transfer", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' For transfers the DELETEPOST stock check runs for every
                                    ' entry. For purchases, sales returns and credit notes it runs
                                    ' only for one document type.
                                    If SysNegativeMsg("IC-TF", row.Cells("Entry No").Value, "DELETEPOST") = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_IC_TF_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.IC_TF, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("IC_TF", "IC_TF")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib3.IC_TF)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_TF) = INDEX_NUM("ame_ic_tf", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "IC-IU" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "IC_IU") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Internal usage entries are read from ame_ic_iu and lock under
                            ' "internal usage".
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_iu", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("internal usage", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Internal usage runs both stock checks in turn, first the
                                ' item-negative function and then SysNegativeMsg, and either one
                                ' can stop the batch.
                                Dim ItemNegative As String = GetFunction("AME_FUN_ITEM_NEG", "P1", "IC-IU", "P2", row.Cells("Entry No").Value, "P3", "USAGE_SAVE_POST")
                                If ItemNegative <> "" Then
                                    Dim NEG() = ItemNegative.Split(";")
                                    If NEG(1) = "0" Then
                                        MsgBox(NEG(0), MsgBoxStyle.Exclamation, AppMsg) : Stopped = True : Exit For
                                    ElseIf MsgBox(NEG(0) & "Do you want to continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, AppMsg) = MsgBoxResult.No Then : Stopped = True : Exit For
                                    End If
                                End If
                                ' Reached only when the function returned nothing or the user
                                ' answered Yes, so a row can pass the first stock check and still
                                ' be stopped by this one.
                                If SysNegativeMsg("IC-IU", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_IC_IU_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1)
                                MyLog(ModuleType.IC_IU, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "IC_IU") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_iu", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Repost of internal usage checks only the period lock.
                                If SysLockPeriod("internal usage", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_IC_IU_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.IC_IU, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "IC_IU") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ic_iu", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("internal usage", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' Reversing internal usage runs only the period-lock check,
                                    ' with no stock or linked-document check.
                                    ExecuteProcedue("AME_PRO_POST_IC_IU_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.IC_IU, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("IC_IU", "IC_IU")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib3.IC_IU)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_IU) = INDEX_NUM("ame_ic_iu", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "IC-ICUOM" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "IC_ICUOM") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Unit-of-measure conversions are read from ame_ic_icuom and lock
                            ' under "inventory convert uom".
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_icuom", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("inventory convert uom", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Unit-of-measure conversions check stock both on post and on
                                ' delete posted.
                                If SysNegativeMsg("IC-ICUOM", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ' Conversions pass four -1 values, P3 to P6.
                                ExecuteProcedue("AME_PRO_POST_IC_ICUOM_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1)
                                MyLog(ModuleType.IC_ICUOM, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "IC_ICUOM") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_icuom", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("inventory convert uom", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_IC_ICUOM_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.IC_ICUOM, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "IC_ICUOM") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ic_icuom", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("inventory convert uom", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' Every conversion goes through the DELETEPOST stock check
                                    ' after the lock and before the _2 procedure runs with P3 = 0.
                                    If SysNegativeMsg("IC-ICUOM", row.Cells("Entry No").Value, "DELETEPOST") = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_IC_ICUOM_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.IC_ICUOM, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("IC_ICUOM", "IC_ICUOM")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib3.IC_ICUOM)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_ICUOM) = INDEX_NUM("ame_ic_icuom", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "IC-IP" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "IC_IP") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Production entries are read from ame_ic_ip and lock under "inventory
                            ' production".
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_ip", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("inventory production", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Production entries check stock both on post and on delete
                                ' posted.
                                If SysNegativeMsg("IC-IP", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ' Production entries pass four -1 values, P3 to P6.
                                ExecuteProcedue("AME_PRO_POST_IC_IP_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1)
                                MyLog(ModuleType.IC_IP, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "IC_IP") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_ip", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("inventory production", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_IC_IP_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.IC_IP, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "IC_IP") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ic_ip", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("inventory production", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' Every production reversal goes through the DELETEPOST stock
                                    ' check after the lock, so a True result leaves the entry
                                    ' posted.
                                    If SysNegativeMsg("IC-IP", row.Cells("Entry No").Value, "DELETEPOST") = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_IC_IP_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.IC_IP, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("IC_IP", "IC_IP")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib3.IC_IP)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_IP) = INDEX_NUM("ame_ic_ip", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "IC-IA" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "IC_IA") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Adjustments are read from ame_ic_ia and lock under "inventory
                            ' adjustment".
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_ia", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("inventory adjustment", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Adjustments check stock both on post and on delete posted.
                                If SysNegativeMsg("IC-IA", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ' Adjustments pass four -1 values, P3 to P6.
                                ExecuteProcedue("AME_PRO_POST_IC_IA_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1)
                                MyLog(ModuleType.IC_IA, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "IC_IA") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_ic_ia", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                If SysLockPeriod("inventory adjustment", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' Adjustments are reversed or reposted through their own _2
                                ' procedure, with P3 set to 1 here and 0 under delete posted.
                                ExecuteProcedue("AME_PRO_POST_IC_IA_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.IC_IA, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "IC_IA") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_ic_ia", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("inventory adjustment", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' Every adjustment reversal is stock-checked in DELETEPOST
                                    ' mode after the lock and before the _2 procedure.
                                    If SysNegativeMsg("IC-IA", row.Cells("Entry No").Value, "DELETEPOST") = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_IC_IA_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.IC_IA, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("IC_IA", "IC_IA")
                If IsNothing(Child) = False Then
                    With CType(Child, Lib3.IC_IA)
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_IA) = INDEX_NUM("ame_ic_ia", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "GL-JE" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "GL_JE") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' Journal entries are found by int_jid, not var_id, and the Entry No
                            ' cell is matched against that column.
                            Dim EntryPeriod As DataTable = GetTable("ame_gl_je", "DATE(dat_date) AS `dat_date`", Nothing, {"int_jid", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Journal entries lock under "journal entry". The lock is checked
                                ' before MyValidJournal, so a locked entry is never validated.
                                If SysLockPeriod("journal entry", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                ' MyValidJournal runs for post, repost and delete posted alike,
                                ' and a True result stops the batch before the procedure.
                                If MyValidJournal(row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                ' The journal post procedure takes only the entry and the user.
                                ExecuteProcedue("AME_PRO_POST_GL_JE_1", "P1", row.Cells("Entry No").Value, "P2", UID)
                                MyLog(ModuleType.GL_JE, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "GL_JE") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("ame_gl_je", "DATE(dat_date) AS `dat_date`", Nothing, {"int_jid", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Every other type's repost runs at most the period-lock check,
                                ' but here MyValidJournal can still stop a journal repost after
                                ' the lock passes.
                                If SysLockPeriod("journal entry", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                If MyValidJournal(row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                ExecuteProcedue("AME_PRO_POST_GL_JE_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.GL_JE, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "GL_JE") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("ame_gl_je", "DATE(dat_date) AS `dat_date`", Nothing, {"int_jid", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    If SysLockPeriod("journal entry", row.Cells("Entry No").Value, EntryPeriod(0)("dat_date")) = True Then : Stopped = True : Exit For : End If
                                    ' For delete posted, validation follows the lock and no
                                    ' linked-document check runs. The reversal then uses the _2
                                    ' procedure with P3 = 0.
                                    If MyValidJournal(row.Cells("Entry No").Value) = True Then : Stopped = True : Exit For : End If
                                    ExecuteProcedue("AME_PRO_POST_GL_JE_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.GL_JE, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("GL_JE", "GL_JE")
                If IsNothing(Child) = False Then
                    ' GL_JE is referenced without a library prefix, unlike the other child forms.
                    With CType(Child, GL_JE)
                        .MdiParent = F
                        .Show()
                        ' The grid's Entry No, here a journal id, is looked up in ame_gl_je and
                        ' stored in the GL_JE slot of ARR_INDEX.
                        ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "POS-AR-IN" Then
                Select Case AT
                    Case Action.Post
                        ' The permission key is "AR_IN_POS", while the branch code is "POS-AR-IN".
                        If MyPermission(FrmRep.FRM, Permission.POST, "AR_IN_POS") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            ' POS sales skip the period-lock check in every action.
                            Dim EntryPeriod As DataTable = GetTable("pos_ar_in", "DATE(dat_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' The stock check runs only on post; repost and delete posted of
                                ' POS sales run no checks after the status lookup.
                                If SysNegativeMsg("POS-AR-IN", row.Cells("Entry No").Value, "POST") = True Then : Stopped = True : Exit For : End If
                                ' POS sales pass four -1 values, P3 to P6.
                                ExecuteProcedue("POS_PRO_POST_AR_IN_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1)
                                MyLog(ModuleType.POS_AR_IN, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "AR_IN_POS") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("pos_ar_in", "DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Nothing stands between the lookup and this call, so Stopped can
                                ' never be set in this case, and each Posted row is reposted in
                                ' turn unless a call throws.
                                ExecuteProcedue("POS_PRO_POST_AR_IN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.POS_AR_IN, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "AR_IN_POS") = True Then : Exit Sub : End If
                        ' Even with no checks per row, delete posted of POS sales still asks the
                        ' one confirmation before any row is read.
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("pos_ar_in", "DATE(dat_date) AS `dat_date`, COALESCE(var_cur, '') AS `var_cur`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    ' The var_cur read by the lookup above is not passed on, and
                                    ' POS sales get no payment-status update here.
                                    ExecuteProcedue("POS_PRO_POST_AR_IN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.POS_AR_IN, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("AR_IN_POS", "AR_IN_POS")
                If IsNothing(Child) = False Then
                    With CType(Child, POS.AR_IN_POS)
                        .MdiParent = F
                        .Show()
                        ' The child is fetched as "AR_IN_POS", but its index goes into the
                        ' POS_AR_IN slot and is looked up in pos_ar_in.
                        ARR_INDEX(OFFSET.POS_AR_IN) = INDEX_NUM("pos_ar_in", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            ElseIf MID = "POS-CARD-TRAN" Then
                Select Case AT
                    Case Action.Post
                        If MyPermission(FrmRep.FRM, Permission.POST, "POS_CARD_TRAN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("pos_card_tran", "DATE(datt_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Open"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' Card transactions run no checks beyond the permission and the
                                ' status lookup.
                                ExecuteProcedue("POS_PRO_POST_CARD_TRAN_1", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", -1, "P4", -1, "P5", -1, "P6", -1)
                                MyLog(ModuleType.POS_CARD_TRAN, ActionType.POST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.Repost
                        If MyPermission(FrmRep.FRM, Permission.REPOST, "POS_CARD_TRAN") = True Then : Exit Sub : End If
                        For Each row As DataGridViewRow In GRD
                            Dim EntryPeriod As DataTable = GetTable("pos_card_tran", "DATE(datt_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                            If EntryPeriod.Rows.Count > 0 Then
                                ' No check stands between the lookup and the procedure, so in
                                ' every card-transaction case Stopped stays False and the batch
                                ' runs to its end unless a call throws.
                                ExecuteProcedue("POS_PRO_POST_CARD_TRAN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 1)
                                MyLog(ModuleType.POS_CARD_TRAN, ActionType.REPOST, row.Cells("Entry No").Value)
                                SM = True
                            End If
                        Next
                    Case Action.DELETE
                        If MyPermission(FrmRep.FRM, Permission.DELETE_POSTED, "POS_CARD_TRAN") = True Then : Exit Sub : End If
                        If Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_POS_DEL, New String() {}) = True Then
                            For Each row As DataGridViewRow In GRD
                                Dim EntryPeriod As DataTable = GetTable("pos_card_tran", "DATE(datt_date) AS `dat_date`", Nothing, {"var_id", "=", row.Cells("Entry No").Value, "AND", "var_status", "=", "Posted"}, Nothing, Nothing)
                                If EntryPeriod.Rows.Count > 0 Then
                                    ' The reversal procedure runs first, and then the posting is
                                    ' undone with P3 = 0. Both run for each row, in that order.
                                    ExecuteProcedue("POS_PRO_CARD_TRAN_REVERSE", "P1", row.Cells("Entry No").Value, "P2", 0)
                                    ExecuteProcedue("POS_PRO_POST_CARD_TRAN_2", "P1", row.Cells("Entry No").Value, "P2", UID, "P3", 0)
                                    MyLog(ModuleType.POS_CARD_TRAN, ActionType.DELETE_POSTED, row.Cells("Entry No").Value)
                                    SM = True
                                End If
                            Next
                        End If
                End Select
                Dim Child As Form = GetChild("POS_CARD_TRAN", "POS_CARD_TRAN")
                If IsNothing(Child) = False Then
                    With CType(Child, POS.POS_CARD_TRAN)
                        .MdiParent = F
                        .Show()
                        ' The index for the card-transaction child is looked up in pos_card_tran
                        ' and stored in the POS_CARD_TRAN slot.
                        ARR_INDEX(OFFSET.POS_CARD_TRAN) = INDEX_NUM("pos_card_tran", GRD(GRD.Count - 1).Cells("Entry No").Value, "")
                        .B_N.PerformClick()
                    End With
                End If
            End If
            ' After a stop, LoadSysPost runs so the list shows the rows changed before the stop,
            ' and no success message is given.
            If Stopped = True Then : LoadSysPost() : Exit Sub : End If
            ' SM stays False when every checked row was skipped by its status filter, so nothing
            ' is shown and nothing is reloaded.
            If SM = True Then
                ' _type starts empty but is always filled when SM is True, because SM is set only
                ' inside the Post, Repost and DELETE cases, the same three mapped below.
                Dim _type As String = ""
                Select Case AT
                    Case Action.Post : _type = "Post"
                    Case Action.Repost : _type = "Repost"
                    Case Action.DELETE : _type = "Delete Posted Transaction"
                End Select
                ' One message for the whole batch, naming the action that ran.
                Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_SUC, {_type})
                ' The list is reloaded after a success or a stop, but not when both flags are
                ' False. A batch where every row was skipped leaves the grid and its ticks
                ' unchanged.
                LoadSysPost()
            End If
        End If
        ' A child form shown above can take the front; this puts this screen back in front. It is
        ' not reached after a permission exit or when there is no data source.
        Me.Focus()
        Me.BringToFront()
    End Sub

End Class
