' Lists posted transactions of a chosen type in a grid and opens a selected entry in its own
' editing form. LoadSysPost runs a stored procedure with the type, status, search column, search
' text, range and from/to dates taken from the form's controls, turns the first column into a
' Boolean check column and binds the result to DGV. LoadSysPostSearch fills C_SEARCH with the
' column names a second procedure returns, and C_SEARCH's text is what LoadSysPost passes as its
' search column. Click_Open reads the Entry No of the current grid row and, by the type in C_TYPE,
' reuses or creates the matching MDI child, stores the entry's index in that form's ARR_INDEX slot
' and clicks its B_N button. MyLinkedTransaction reports whether a stored function finds other
' records using a posted transaction.
Imports System.Data
Imports System.Data.DataTableExtensions
Imports MySql.Data.MySqlClient
Imports Lib1
Imports Lib2
Imports Lib3
Imports POS

Partial Public Class POST
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reads and writes the class-level P1 field with no checks; inside MyLinkedTransaction a
	''' parameter of the same name hides this field.
	''' </summary>
	Public Property SET_P1 As String
		Get
			Return P1
		End Get
		Set(ByVal value As String)
			P1 = value
		End Set
	End Property

	''' <summary>
	''' After the designer builds the controls, LoadSysType gets the three combo boxes and three
	''' keys in matching order, so C_TYPE goes with POST_TT, C_STATUS with POST_ST and C_RANGE with
	''' DATE_RANGE; keep both arrays in the same order.
	''' </summary>
	Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Call LoadSysType("POST", {C_TYPE, C_STATUS, C_RANGE}, {"POST_TT", "POST_ST", "DATE_RANGE"})

	End Sub

	''' <summary>
	''' Reloads the grid from the database; while no type is selected in C_TYPE nothing happens and
	''' the grid keeps its previous contents.
	''' </summary>
	Sub LoadSysPost()

		If C_TYPE.SelectedIndex >= 0 Then
			Dim CR As New cls_Combobox
			Dim DT As DataTable
			' The arguments are name/value pairs P1 to P7 for the procedure, and only the first
			' result table is used. Both dates drop their time part and go as yyyy-MM-dd text, so
			' a picker set to any time of a day sends just that day.
			DT = GetProcedure("AME_PRO_LOAD_POST", "P1", C_TYPE.Text.Trim, _
							  "P2", C_STATUS.Text.Trim, _
							  "P3", C_SEARCH.Text.Trim, _
							  "P4", T_SEARCH.Text.Trim, _
							  "P5", C_RANGE.Text.Trim, _
							  "P6", D_F.Value.Date.ToString("yyyy-MM-dd"), _
							  "P7", D_T.Value.Date.ToString("yyyy-MM-dd")).Tables(0)
			' Clone copies only the schema, and DataColumn.DataType can be changed only while the
			' table holds no rows. This is why the copy is emptied before column 0 becomes Boolean
			' and before any source row is handed to CR.AddRow.
			CR.Table = DT.Clone
			CR.Table.Rows.Clear()
			CR.Table.Columns(0).DataType = GetType(Boolean)
			' Each source row is handed to CR.AddRow, which fills CR.Table; rows reach the grid
			' only through that table.
			DT.Rows.Cast(Of DataRow).ToList.ForEach(AddressOf CR.AddRow)

			' Clearing DataSource before assigning the new table makes the grid rebuild its
			' columns from CR.Table's schema, so the settings below apply to fresh columns on each
			' reload.
			DGV.DataSource = Nothing
			DGV.DataSource = CR.Table
			' Column 0 is the Boolean check column, so its name and header are blanked and it is
			' narrowed to 40. The procedure must return columns named Date, Status and Remark,
			' since they are looked up by name below.
			DGV.Columns(0).Name = ""
			DGV.Columns(0).HeaderText = ""
			DGV.Columns(0).Width = 40
			DGV.Columns("Date").Width = 75
			DGV.Columns("Status").Width = 70
			DGV.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
			DGV.Columns("Remark").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
			' Columns 0 to 2, including the check column, stay editable; every column from index 3
			' on is read-only.
			DGV.Columns.Cast(Of DataGridViewColumn)().Where(Function(X) X.Index >= 3).ToList.ForEach(Sub(X) X.ReadOnly = True)
			' Sort is called once per column in index order, and each call re-sorts the whole grid
			' by that one column.
			DGV.Columns.Cast(Of DataGridViewColumn).ToList.ForEach(Sub(X) DGV.Sort(X, System.ComponentModel.ListSortDirection.Ascending))

			' Only CheckBox controls hosted directly in the grid's Controls collection are
			' disabled; check-column cells are not controls and stay editable.
			DGV.Controls.Cast(Of Control).Where(Function(X) X.GetType Is GetType(CheckBox)).ToList.ForEach(Sub(B) B.Enabled = False)

			' Finds the first row, in the grid's current sorted order, whose check cell holds
			' True; rows with no value in that cell are skipped.
			Dim ROW = (From C In DGV.Rows Where Not IsNothing(DirectCast(C, DataGridViewRow).Cells(0).Value) AndAlso DirectCast(DirectCast(C, DataGridViewRow).Cells(0).Value, Boolean) = True Select DirectCast(C, DataGridViewRow).Cells(0)).FirstOrDefault
			If Not IsNothing(ROW) Then
				' Making that cell current, setting it to True again and calling EndEdit commits
				' the value to the bound row and leaves the grid on the first checked entry. With
				' no checked row the current cell stays where the rebinding put it.
				DGV.CurrentCell = ROW
				DGV.CurrentCell.Value = True
				DGV.EndEdit()
			End If
		End If
	End Sub
	''' <summary>
	''' Fills the search-field combo with the column names of the procedure's first result table,
	''' not its rows, so a result with columns but no rows still gives a full list. The list is
	''' cleared first so repeated calls do not duplicate entries; Keys goes to the procedure as P1.
	''' </summary>
	Sub LoadSysPostSearch(ByVal Keys As String)
		Dim DT As DataTable = GetProcedure("AME_PRO_LOAD_POST_SEARCH", _
										   "P1", Keys).Tables(0)

		C_SEARCH.Items.Clear()
		DT.Columns.Cast(Of DataColumn).ToList.ForEach(Sub(C) C_SEARCH.Items.Add(C.ColumnName))
	End Sub
	''' <summary>
	''' Returns True after warning the user with the text the stored function returned, whenever
	''' that text is not empty; an empty result means nothing else uses the transaction, and False
	''' is returned. The third argument is always an empty string and the fourth always 1 here.
	''' </summary>
	Function MyLinkedTransaction(ByVal P1 As String, ByVal P2 As String) As Boolean
		Dim ERR As String = GetFunction("AME_FUN_EDIT_VEN_CUS", "P1", P1 _
										, "P2", P2 _
										, "P3", "" _
										, "P4", 1)
		If Not ERR = "" Then MsgBox("You cannot delete posted transaction because it used in:" & vbCrLf & ERR, MsgBoxStyle.Exclamation, AppMsg) : Return True
		Return False
	End Function
	''' <summary>
	''' Opens the current row's entry in its own form. Nothing happens without a current cell or
	''' when C_TYPE holds a type not matched below, and the grid must have an Entry No column.
	''' </summary>
	Sub Click_Open()
        If Not IsNothing(DGV.CurrentCell) Then
            Dim VAL As String = DGV.Item("Entry No", DGV.CurrentCell.RowIndex).Value
            Dim TYPE As String = C_TYPE.Text.Trim.ToUpper

            ' Every case follows the same steps: check view permission, reuse an open child
            ' through GetChild or create one, attach it to F as an MDI child and show it, store
            ' the entry's index from INDEX_NUM in ARR_INDEX, then click B_N.
            Select Case TYPE
                Case "AP-IN"
                    ' MyPermission returning True ends the method here, so True means the view is
                    ' refused and no form is opened or created.
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_IN") = True Then Exit Sub
				' When GetChild gives Nothing a new form is made; otherwise the open form is
				' reused instead of opening a second copy.
				Dim CHILD = GetChild("AP_IN", "AP_IN")
				Dim FRM As AP_IN = Nothing
				If IsNothing(CHILD) Then
					FRM = New AP_IN
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ' The slot is written before B_N is clicked, so anything the click runs
                        ' sees the new value. Each case writes its own fixed slot, so
                        ' keep the slot and the form paired as they are.
                        ARR_INDEX(OFFSET.AP_IN) = INDEX_NUM("ame_ap_in", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "AP-RET"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_RET") = True Then Exit Sub
				Dim CHILD = GetChild("AP_RET", "AP_RET")
				Dim FRM As AP_RET = Nothing
				If IsNothing(CHILD) Then
					FRM = New AP_RET
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AP_RET) = INDEX_NUM("ame_ap_ret", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "AP-DN"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_DN") = True Then Exit Sub
				Dim CHILD = GetChild("AP_DN", "AP_DN")
				Dim FRM As AP_DN = Nothing
				If IsNothing(CHILD) Then
					FRM = New AP_DN
				Else
					FRM = CHILD
				End If

                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AP_DN) = INDEX_NUM("ame_ap_dn", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "AP-PY"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_PY") = True Then Exit Sub
				Dim CHILD = GetChild("AP_PY", "AP_PY")
				Dim FRM As AP_PY = Nothing
				If IsNothing(CHILD) Then
					FRM = New AP_PY
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AP_PY) = INDEX_NUM("ame_ap_py", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "AP-RF"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AP_RF") = True Then Exit Sub
				Dim CHILD = GetChild("AP_RF", "AP_RF")
				Dim FRM As AP_RF = Nothing
				If IsNothing(CHILD) Then
					FRM = New AP_RF
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ' AP-RF and AR-RF both look up ame_refund and differ only by the third
                        ' argument, 0 here and 1 for AR-RF, so keep each value with its own case.
                        ARR_INDEX(OFFSET.AP_RF) = INDEX_NUM("ame_refund", VAL, 0)
                        .B_N.PerformClick()
                    End With

                Case "AR-IN"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_IN") = True Then Exit Sub
				Dim CHILD = GetChild("AR_IN", "AR_IN")
				Dim FRM As AR_IN = Nothing
				If IsNothing(CHILD) Then
					FRM = New AR_IN
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AR_IN) = INDEX_NUM("ame_ar_in", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "AR-RET"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_RET") = True Then Exit Sub
				Dim CHILD = GetChild("AR_RET", "AR_RET")
				Dim FRM As AR_RET = Nothing
				If IsNothing(CHILD) Then
					FRM = New AR_RET
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AR_RET) = INDEX_NUM("ame_ar_ret", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "AR-CN"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_CN") = True Then Exit Sub
				Dim CHILD = GetChild("AR_CN", "AR_CN")
				Dim FRM As AR_CN = Nothing
				If IsNothing(CHILD) Then
					FRM = New AR_CN
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AR_CN) = INDEX_NUM("ame_ar_cn", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "AR-PY"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_PY") = True Then Exit Sub
				Dim CHILD = GetChild("AR_PY", "AR_PY")
				Dim FRM As AR_PY = Nothing
				If IsNothing(CHILD) Then
					FRM = New AR_PY
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.AR_PY) = INDEX_NUM("ame_ar_py", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "AR-RF"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_RF") = True Then Exit Sub
				Dim CHILD = GetChild("AR_RF", "AR_RF")
				Dim FRM As AR_RF = Nothing
				If IsNothing(CHILD) Then
					FRM = New AR_RF
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ' Same table as AP-RF, with 1 as the third argument in place of 0.
                        ARR_INDEX(OFFSET.AR_RF) = INDEX_NUM("ame_refund", VAL, 1)
                        .B_N.PerformClick()
                    End With

                Case "IC-TF"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_TF") = True Then Exit Sub
				Dim CHILD = GetChild("IC_TF", "IC_TF")
				Dim FRM As IC_TF = Nothing
				If IsNothing(CHILD) Then
					FRM = New IC_TF
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_TF) = INDEX_NUM("ame_ic_tf", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "IC-IU"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_IU") = True Then Exit Sub
				Dim CHILD = GetChild("IC_IU", "IC_IU")
				Dim FRM As IC_IU = Nothing
				If IsNothing(CHILD) Then
					FRM = New IC_IU
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_IU) = INDEX_NUM("ame_ic_iu", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "IC-ICUOM"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_ICUOM") = True Then Exit Sub
				Dim CHILD = GetChild("IC_ICUOM", "IC_ICUOM")
				Dim FRM As IC_ICUOM = Nothing
				If IsNothing(CHILD) Then
					FRM = New IC_ICUOM
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_ICUOM) = INDEX_NUM("ame_ic_icuom", VAL, "")
                        .B_N.PerformClick()
                    End With

                Case "IC-IP"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_IP") = True Then Exit Sub
				Dim CHILD = GetChild("IC_IP", "IC_IP")
				Dim FRM As IC_IP = Nothing
				If IsNothing(CHILD) Then
					FRM = New IC_IP
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_IP) = INDEX_NUM("ame_ic_ip", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "IC-IA"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "IC_IA") = True Then Exit Sub
				Dim CHILD = GetChild("IC_IA", "IC_IA")
				Dim FRM As IC_IA = Nothing
				If IsNothing(CHILD) Then
					FRM = New IC_IA
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.IC_IA) = INDEX_NUM("ame_ic_ia", VAL, "")
                        .B_N.PerformClick()
                    End With
                Case "GL-JE"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "GL_JE") = True Then Exit Sub
				Dim CHILD = GetChild("GL_JE", "GL_JE")
				Dim FRM As GL_JE = Nothing
				If IsNothing(CHILD) Then
					FRM = New GL_JE
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", VAL, "")
                        .B_N.PerformClick()
                    End With
                ' The two POS cases add one step after clicking B_N: a newly created form is
                ' registered through F.AddToOpenWindows under its Name.
                Case "POS-AR-IN"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "AR_IN_POS") = True Then Exit Sub
				Dim CHILD = GetChild("AR_IN_POS", "AR_IN_POS")
				Dim FRM As AR_IN_POS = Nothing
				If IsNothing(CHILD) Then
					FRM = New AR_IN_POS
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.POS_AR_IN) = INDEX_NUM("pos_ar_in", VAL, "")
                        .B_N.PerformClick()

					' Only a form created in this call is registered; a child reused from GetChild
					' is skipped, so this code does not add it to the open windows again.
					If IsNothing(CHILD) Then
						F.AddToOpenWindows(.Name, "", "")
					End If
				End With
                Case "POS-CARD-TRAN"
                    If MyPermission(FrmRep.FRM, Permission.VIEW, "POS_CARD_TRAN") = True Then Exit Sub
				Dim CHILD = GetChild("POS_CARD_TRAN", "POS_CARD_TRAN")
				Dim FRM As POS_CARD_TRAN = Nothing
				If IsNothing(CHILD) Then
					FRM = New POS_CARD_TRAN
				Else
					FRM = CHILD
				End If
                    With FRM
                        .BringToFront()
                        .MdiParent = F
                        .Show()
                        ARR_INDEX(OFFSET.POS_CARD_TRAN) = INDEX_NUM("pos_card_tran", VAL, "")
                        .B_N.PerformClick()
					If IsNothing(CHILD) Then
						F.AddToOpenWindows(.Name, "", "")
					End If
				End With
			End Select
		End If

	End Sub
End Class
