Partial Public Class GL_JE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The last Else branch serves every sender not tested above, which here is B_NUM. A new button
    ''' added to this Handles list without its own branch will fall into the source-document opening
    ''' code.
    ''' </summary>
    Public Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_GL_JE.Click, B_NUM.Click, B_ID.Click, B_RATE.Click
        ' Every branch below runs inside this one Try. An exception from a dialog, a lookup or a
        ' form creation ends the click at the Catch at the bottom and never reaches the caller.
        Try
            ' Is compares object references, so only these exact control instances match. The
            ' tests run in order B_ID, B_GL_JE, B_RATE, and anything else reaches the
            ' document-opening Else.
            If sender Is B_ID Then
                Dim FRM As DIALOG
                ' A new dialog object is created on each click. Its procedure name and parameter
                ' are set before ShowDialog, so the dialog already has them when it opens.
                FRM = New DIALOG
                ' Inside the With block, names starting with a dot refer to the dialog. Names
                ' without a dot, such as T_ID, ARR_INDEX and B_N, resolve outside it, so B_N here
                ' is this form's button, not the dialog's.
                With FRM
                    '---------------------------------PRO----------------------------------
                    .Pro_ProcedureName = "AME_PRO_DIALOG_GL_JE"
                    '---------------------------------PAR----------------------------------
                    .Pro_Param.Add(T_ID.Text.Trim)
                    '---------------------------------SHOW----------------------------------
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Column 0 of the dialog's selected row supplies the key looked up in the
                        ' ame_gl_je table. The dialog's grid must keep that key in its first
                        ' column, or the lookup receives some other value.
                        Dim ROW As DataGridViewRow
                        ' SelectedRows(0) assumes the dialog returned OK with a row selected. If
                        ' none is selected it throws, and the Catch reports the error instead of
                        ' loading an entry.
                        ROW = .dgv.SelectedRows(0)
                        '---------------------------------
                        ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", ROW.Cells(0).Value, "")
                        '---------------------------------
                        B_N.PerformClick()
                    End If

                End With
            ElseIf sender Is B_GL_JE Then
                ' This is the same flow as the B_ID branch but uses a different dialog procedure.
                ' Both pass the trimmed T_ID text as the only parameter and write slot OFFSET.GL_JE.
                Dim FRM As DIALOG
                ' A fresh dialog is created here, as in the B_ID branch. The two branches differ
                ' only in the procedure name string, so a change to how the result is handled must
                ' be made in both.
                FRM = New DIALOG
                With FRM
                    '---------------------------------PRO----------------------------------
                    .Pro_ProcedureName = "AME_PRO_DIALOG_GL_JE_1"
                    '---------------------------------PAR----------------------------------
                    .Pro_Param.Add(T_ID.Text.Trim)
                    '---------------------------------SHOW----------------------------------
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        Dim ROW As DataGridViewRow
                        ' As in the B_ID branch, this throws when no row is selected. The Catch
                        ' then reports it, and ARR_INDEX is left unchanged because the assignment
                        ' below never runs.
                        ROW = .dgv.SelectedRows(0)
                        '---------------------------------
                        ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", ROW.Cells(0).Value, "")
                        '---------------------------------
                        B_N.PerformClick()
                    End If

                End With
            ElseIf sender Is B_RATE Then
                ' The rate screen needs EDIT permission, while opening a source document needs
                ' only VIEW.
                If MyPermission(FrmRep.FRM, Permission.EDIT, "MT_EXC_RAT") = True Then
                    ' Returning here skips the rate form entirely. Neither MyCurrency nor
                    ' Calculate_Detail_Again runs, so the entry keeps its current rate.
                    Exit Sub
                End If
                ' The rate form is not looked up with GetChild, unlike the document screens below.
                ' A new instance is created on every click and shown modally, and it is never made
                ' an MDI child.
                Dim FRM As New MT.MT_EXC_RAT
                With FRM
                    ' The rate dialog opens on this entry's date and currency, so the rate it
                    ' maintains is the one this entry is converted with.
                    .D_DATE.Value = D_DATE.Value
                    ' Item 3 is ticked before the dialog is shown. C_LIST must hold at least four
                    ' items, or this throws and the Catch reports it.
                    .C_LIST.SetItemChecked(3, True)
                    ' SendKeys.Send only queues the keystrokes and does not wait. They are handled
                    ' once ShowDialog starts the dialog's message loop, so the two TABs go to the
                    ' rate dialog, not to this form. Moving these calls after ShowDialog would
                    ' send them only after the dialog closes.
                    SendKeys.Send("{TAB}")
                    SendKeys.Send("{TAB}")
                    ' The trimmed currency code is added to the rate form's Param list before
                    ' ShowDialog. It is therefore already present, together with the copied date,
                    ' when the dialog starts.
                    .Param.Add(T_CUR.Text.Trim)
                    ' ShowDialog blocks until the rate form closes. Any result other than OK skips
                    ' the refresh, including closing the form from its title bar, which returns
                    ' Cancel.
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' The currency is refreshed before the detail lines are recalculated, so
                        ' the recalculation uses the rate just saved. This runs only when the
                        ' dialog returns OK.
                        MyCurrency(2)
                        ' Calculate_Master is not called here, so only the detail lines are
                        ' recalculated after a rate change. D_DATE_Leave below does the opposite:
                        ' it recalculates the master totals and not the detail lines.
                        Calculate_Detail_Again()
                    End If
                End With
            Else
                ' T_MOD picks which screen opens, and T_NUM supplies the document number. Every
                ' document branch passes the trimmed T_NUM text to INDEX_NUM, so both fields must
                ' be filled before B_NUM is clicked.
                Dim val As String

                ' The document type is matched exactly after trimming. A value that matches no
                ' branch does nothing and gives no message.
                val = T_MOD.Text.Trim
                '=============================================================================================
                '                                        Start Account Payable
                '=============================================================================================
                If val = "AP-IN" Then
                    ' When MyPermission returns True the handler exits before any form is looked
                    ' up or created, so nothing opens. Every document branch below makes this
                    ' check first.
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_IN") = True Then
                        Exit Sub
                    End If
                    ' Each branch repeats the same steps with names that must agree: the
                    ' hyphenated T_MOD value, the underscore screen name passed to MyPermission
                    ' and GetChild, the table name passed to INDEX_NUM, and the OFFSET slot. A new
                    ' document type needs its own ElseIf with every one of these set.
                    Dim x As Form
                    ' [LIB] is typed to the concrete screen class. This lets the With block below
                    ' reach that class's B_N button, whereas a variable of type Form would have to
                    ' reach it late-bound.
                    Dim [LIB] As Lib1.AP_IN
                    ' An open instance of the child form is reused when GetChild finds one, so
                    ' only one copy of each document screen is open. The CType below assumes the
                    ' found form has this type. If it does not, the cast throws and the Catch
                    ' reports it.
                    x = GetChild("AP_IN", "AP_IN")
                    [LIB] = Nothing

                    ' A result of Nothing from GetChild leads to a new screen. Any other result is
                    ' reused, and then only the cast on the Else line decides whether the reuse
                    ' succeeds.
                    If IsNothing(x) Then
                        ' The new screen has not been shown yet, so the MdiParent and Show steps
                        ' below take effect before it first appears.
                        [LIB] = New Lib1.AP_IN
                    Else
                        ' CType succeeds only when the found form is a Lib1.AP_IN or a class
                        ' derived from it.
                        [LIB] = CType(x, Lib1.AP_IN)
                    End If
                    With [LIB]
                        ' On a reused screen this raises it above the other MDI children. A new
                        ' screen does not appear until Show runs below.
                        .BringToFront()
                        ' MdiParent is set before Show so the form opens inside the main window,
                        ' not as a separate top-level window.
                        .MdiParent = F
                        ' Show is not modal, so the handler carries on at once. The screen is
                        ' already visible when INDEX_NUM runs. If that lookup throws, the screen
                        ' stays open but B_N is never clicked on it.
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AP_IN) = INDEX_NUM("ame_ap_in", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With

                ElseIf val = "AP-RET" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_RET") = True Then
                        ' Exit Sub leaves through the Try without reaching the Catch, so a refused
                        ' screen produces no error message from this handler.
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib1.AP_RET
                    x = GetChild("AP_RET", "AP_RET")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib1.AP_RET
                    Else
                        [LIB] = CType(x, Lib1.AP_RET)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        ' After Show, the AP-RET lookup is stored in its own OFFSET.AP_RET slot.
                        ' Each document type has a separate slot, so opening this screen does not
                        ' change the index held for another type.
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AP_RET) = INDEX_NUM("ame_ap_ret", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With

                ElseIf val = "AP-DN" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_DN") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib1.AP_DN
                    x = GetChild("AP_DN", "AP_DN")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib1.AP_DN
                    Else
                        [LIB] = CType(x, Lib1.AP_DN)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AP_DN) = INDEX_NUM("ame_ap_dn", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With

                ElseIf val = "AP-PY" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_PY") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib1.AP_PY
                    x = GetChild("AP_PY", "AP_PY")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib1.AP_PY
                    Else
                        [LIB] = CType(x, Lib1.AP_PY)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AP_PY) = INDEX_NUM("ame_ap_py", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With

                ElseIf val = "AP-RF" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_RF") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib1.AP_RF
                    x = GetChild("AP_RF", "AP_RF")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib1.AP_RF
                    Else
                        [LIB] = CType(x, Lib1.AP_RF)
                    End If
                    With [LIB]
                        ' A Manual start position places the form at its Location, not at the
                        ' default position. Only some branches set this, so screens may open in
                        ' different places.
                        .StartPosition = FormStartPosition.Manual
                        .BringToFront()
                        .MdiParent = F
                        ' This screen's lookup uses the ame_refund table with 0 as the third
                        ' argument. The AR-RF branch uses the same table with 1, so that argument
                        ' is the only difference between the payable and receivable refund lookups
                        ' in these calls.
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AP_RF) = INDEX_NUM("ame_refund", T_NUM.Text.Trim, 0)
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                    '=============================================================================================
                    '                                        Start Account Receivable
                    '=============================================================================================
                ElseIf val = "AR-IN" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_IN") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    ' Receivable screens come from Lib2 and payable screens from Lib1. The prefix
                    ' of the T_MOD value is what chooses between them, so AR-IN and AP-IN open
                    ' different classes.
                    Dim [LIB] As Lib2.AR_IN
                    x = GetChild("AR_IN", "AR_IN")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib2.AR_IN
                    Else
                        [LIB] = CType(x, Lib2.AR_IN)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AR_IN) = INDEX_NUM("ame_ar_in", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With

                ElseIf val = "AR-RET" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_RET") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib2.AR_RET
                    x = GetChild("AR_RET", "AR_RET")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib2.AR_RET
                    Else
                        [LIB] = CType(x, Lib2.AR_RET)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AR_RET) = INDEX_NUM("ame_ar_ret", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With

                ElseIf val = "AR-CN" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_CN") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib2.AR_CN
                    x = GetChild("AR_CN", "AR_CN")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib2.AR_CN
                    Else
                        [LIB] = CType(x, Lib2.AR_CN)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AR_CN) = INDEX_NUM("ame_ar_cn", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With


                ElseIf val = "AR-PY" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_PY") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib2.AR_PY
                    x = GetChild("AR_PY", "AR_PY")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib2.AR_PY
                    Else
                        [LIB] = CType(x, Lib2.AR_PY)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AR_PY) = INDEX_NUM("ame_ar_py", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With

                ElseIf val = "AR-RF" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_RF") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib2.AR_RF
                    x = GetChild("AR_RF", "AR_RF")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib2.AR_RF
                    Else
                        [LIB] = CType(x, Lib2.AR_RF)
                    End If
                    With [LIB]
                        ' StartPosition is only read when a form is first shown. On a reused
                        ' screen that is already open, this line has no effect on where it
                        ' appears.
                        .StartPosition = FormStartPosition.Manual
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.AR_RF) = INDEX_NUM("ame_refund", T_NUM.Text.Trim, 1)
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                    '=============================================================================================
                    '                                        Start Inventory 
                    '=============================================================================================
                ElseIf val = "IC-IU" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_IU") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib3.IC_IU
                    x = GetChild("IC_IU", "IC_IU")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib3.IC_IU
                    Else
                        [LIB] = CType(x, Lib3.IC_IU)
                    End If
                    With [LIB]
                        ' Every inventory and cash bank branch sets a Manual start position, as
                        ' the two refund branches do. The other payable, receivable and POS
                        ' branches leave the default position.
                        .StartPosition = FormStartPosition.Manual
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.IC_IU) = INDEX_NUM("ame_ic_iu", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                ElseIf val = "IC-ICUOM" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_ICUOM") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib3.IC_ICUOM
                    x = GetChild("IC_ICUOM", "IC_ICUOM")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib3.IC_ICUOM
                    Else
                        [LIB] = CType(x, Lib3.IC_ICUOM)
                    End If
                    With [LIB]
                        .StartPosition = FormStartPosition.Manual
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.IC_ICUOM) = INDEX_NUM("ame_ic_icuom", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                ElseIf val = "IC-IA" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_IA") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib3.IC_IA
                    x = GetChild("IC_IA", "IC_IA")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib3.IC_IA
                    Else
                        [LIB] = CType(x, Lib3.IC_IA)
                    End If
                    With [LIB]
                        .StartPosition = FormStartPosition.Manual
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.IC_IA) = INDEX_NUM("ame_ic_ia", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                ElseIf val = "IC-IP" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_IP") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As Lib3.IC_IP
                    x = GetChild("IC_IP", "IC_IP")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib3.IC_IP
                    Else
                        [LIB] = CType(x, Lib3.IC_IP)
                    End If
                    With [LIB]
                        .StartPosition = FormStartPosition.Manual
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.IC_IP) = INDEX_NUM("ame_ic_ip", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                    '=============================================================================================
                    '                                        Start Cash Bank
                    '=============================================================================================
                ElseIf val = "CB-CAR" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "CB_CAR") = True Then
                        Exit Sub
                    End If

                    Dim x As Form
                    Dim [LIB] As Lib4.CB_CAR
                    x = GetChild("CB_CAR", "CB_CAR")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib4.CB_CAR
                    Else
                        [LIB] = CType(x, Lib4.CB_CAR)
                    End If
                    With [LIB]
                        .StartPosition = FormStartPosition.Manual
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.CB_CAR) = INDEX_NUM("ame_cb_car", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With

                ElseIf val = "CB-CAC" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "CB_CAC") = True Then
                        Exit Sub
                    End If

                    Dim x As Form
                    Dim [LIB] As Lib4.CB_CAC
                    x = GetChild("CB_CAC", "CB_CAC")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New Lib4.CB_CAC
                    Else
                        [LIB] = CType(x, Lib4.CB_CAC)
                    End If
                    With [LIB]
                        .StartPosition = FormStartPosition.Manual
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.CB_CAC) = INDEX_NUM("ame_cb_cac", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                    '=============================================================================================
                    '                                        Start POS
                    '=============================================================================================
                ElseIf val = "POS-AR-IN" Then
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_IN_POS") = True Then
                        Exit Sub
                    End If
                    ' The T_MOD value POS-AR-IN maps to the screen name AR_IN_POS, with the words
                    ' in a different order, while the slot is OFFSET.POS_AR_IN and the table is
                    ' pos_ar_in. A new POS type must match each of these spellings separately,
                    ' because no single pattern covers them.
                    Dim x As Form
                    Dim [LIB] As POS.AR_IN_POS
                    x = GetChild("AR_IN_POS", "AR_IN_POS")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New POS.AR_IN_POS
                    Else
                        [LIB] = CType(x, POS.AR_IN_POS)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.POS_AR_IN) = INDEX_NUM("pos_ar_in", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                ElseIf val = "POS-CARD-TRAN" Then
                    ' The POS screens come from the POS namespace and open at the default
                    ' position, like most payable and receivable documents.
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "POS_CARD_TRAN") = True Then
                        Exit Sub
                    End If
                    Dim x As Form
                    Dim [LIB] As POS.POS_CARD_TRAN
                    x = GetChild("POS_CARD_TRAN", "POS_CARD_TRAN")
                    [LIB] = Nothing

                    If IsNothing(x) Then
                        [LIB] = New POS.POS_CARD_TRAN
                    Else
                        [LIB] = CType(x, POS.POS_CARD_TRAN)
                    End If
                    With [LIB]
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        '---------------------------------
                        ARR_INDEX(OFFSET.POS_CARD_TRAN) = INDEX_NUM("pos_card_tran", T_NUM.Text.Trim, "")
                        '---------------------------------
                        .B_N.PerformClick()
                    End With
                End If
                '-------------------------------------
            End If

        Catch ex As Exception
            ' Every failure in this handler, including a bad cast, a missing selection or an
            ' out-of-range item index, is shown as a crash message and not rethrown. The click
            ' then ends with nothing opened.
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This handler refreshes the currency and then recalculates only the master totals. The rate
    ''' button instead follows the refresh with a recalculation of the detail lines.
    ''' </summary>
    Public Sub D_DATE_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles D_DATE.Leave
        ' This runs on every Leave, even when the date was not changed. MyCurrency runs before
        ' Calculate_Master so the master totals use the rate for the new date.
        MyCurrency(2)
        ' There is no Try in this handler. If MyCurrency throws, Calculate_Master does not run and
        ' the exception leaves the Leave event handler.
        Calculate_Master()
    End Sub
End Class
