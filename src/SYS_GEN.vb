''' <summary>
''' Shows a pick-list of orders returned by the AME_PRO_DIALOG_ORDER procedure, filtered by date
''' range, status and vendor or customer id, with a checkbox first column that the user ticks.
''' ModuleId must be set before the form loads, because Load_Form uses it to fill the status list
''' and Load_Data passes it to the procedure. Load_Data rebuilds the grid, and it runs again when
''' the user changes the range or status, or picks a vendor from the modal DIALOG or from the SHOW
''' lookup embedded under T_VEN. CTRL records which box opened SHOW, so that its selection and
''' closing events come back to that box. Rows whose second column value is in Param start ticked,
''' and Save returns OK after committing the last edit.
''' </summary>
Public Class SYS_GEN

    ''' <summary>
    ''' Public Enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CTRL_KEYPRESS
        ''' <summary>
        ''' The only member; TextBox_KeyPress stores it in CTRL when the lookup is opened from
        ''' T_VEN.
        ''' </summary>
        T_VEN
    End Enum

    Sub New()
        InitializeComponent()
        ' Param starts empty, so Load_Data's Contains check works even if the caller never fills
        ' it.
        Param = New List(Of Object)
    End Sub

    ''' <summary>
    ''' Sends the range text, the from and to dates, ModuleId, the trimmed vendor text and the
    ''' status text to the procedure; var_column and P4 are sent empty.
    ''' </summary>
    Sub Load_Data()
        Dim Orders As DataTable

        Dim dt As DataTable = CustomModule.GetProcedure("AME_PRO_DIALOG_ORDER", _
                                                         "var_column", "", _
                                                         "var_range", C_RANGE.Text.Trim, _
                                                         "dat_df", D_F.Value, _
                                                         "dat_dt", D_T.Value, _
                                                         "P1", ModuleId, "P2", T_VEN.Text.Trim, _
                                                         "P3", C_STATUS.Text.Trim, "P4", "").Tables(0)

        ' Clone copies only the schema, so column 0 can become Boolean before any rows exist,
        ' since ADO.NET refuses type changes on a column with data; the rows are imported
        ' afterwards, which lets the grid draw checkboxes.
        Orders = dt.Clone
        Orders.Clear()
        Orders.Columns(0).DataType = GetType(Boolean)
        dt.Rows.Cast(Of DataRow).ToList.ForEach(Sub(r) Orders.ImportRow(r))
        DGV.DataSource = Orders
        DGV.Rows.Cast(Of DataGridViewRow).ToList.ForEach(Sub(r)
                                                             ' List.Contains uses Object.Equals, so types must
                                                             ' match: a boxed Integer 7 in Param does not match a
                                                             ' cell holding Long 7.
                                                             If Param.Contains(r.Cells(1).Value) Then r.Cells(0).Value = True
                                                         End Sub)

        ' Only the checkbox column is left editable.
        DGV.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Index > 0).ToList.ForEach(Sub(c) c.ReadOnly = True)
        Orders.Columns.Cast(Of DataColumn).ToList.ForEach(Sub(c)
                                                          Select Case c.DataType
                                                              Case GetType(DateTime)
                                                                  DGV.Columns(c.ColumnName).DefaultCellStyle.Format = "dd-MMM-yyyy"
                                                              ' Integer columns also get N2, so a count of 5 shows
                                                              ' as 5.00.
                                                              Case GetType(Integer), GetType(Double), GetType(Decimal)
                                                                  DGV.Columns(c.ColumnName).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                                                                  DGV.Columns(c.ColumnName).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                                                  DGV.Columns(c.ColumnName).DefaultCellStyle.Format = "N2"
                                                          End Select
                                                      End Sub)
        DGV.AutoResizeColumns()

        ' Runs after AutoResizeColumns so the checkbox column ends up with a fixed 40-pixel width
        ' and a blank header.
        DGV.Columns(0).Name = "" : DGV.Columns(0).HeaderText = "" : DGV.Columns(0).Width = 40

        If ModuleId.Contains("AR-") Then L_VEN.Text = "Customer Id"
    End Sub

    ''' <summary>
    ''' One handler serves both buttons; EndEdit commits a pending checkbox click, so the caller
    ''' reads the final ticks after OK.
    ''' </summary>
    Sub M_SAVE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles M_SAVE.Click, M_CLOSE.Click
        If sender Is M_SAVE Then
            DGV.EndEdit() : DialogResult = Windows.Forms.DialogResult.OK
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Public Sub Load_Form(ByVal s As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            CustomModule.MyIcon(Me) : Me.Top = 0
            CustomModule.LoadSysType("POST", {C_RANGE}, {"DATE_RANGE"})

            ' Only these three ids set the status choices; index 1 then selects "Open" in each
            ' list.
            Select Case ModuleId
                Case "AP-PO"
                    C_STATUS.DataSource = {"All", "Open", "Partially Received", "Fully Received", "Cancelled"}
                Case "AR-SO"
                    C_STATUS.DataSource = {"All", "Open", "Close - Won", "Close - Lost"}
                Case "AR-IN"
                    C_STATUS.DataSource = {"All", "Open", "Partially Invoiced", "Fully Invoiced", "Cancelled"}
            End Select
            C_RANGE.SelectedIndex = 0 : C_STATUS.SelectedIndex = 1
            ' The date pickers are disabled because their values come from the chosen range.
            CustomModule.EnableCtrl(False, D_F, D_T)
            Call Load_Data() : System.Windows.Forms.SendKeys.Send("{TAB}")
        Catch ex As Exception : Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub

    Public Sub C_RANGE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C_RANGE.SelectedIndexChanged, C_STATUS.SelectedIndexChanged
        ' Assignments made in Load_Form happen before either box has focus, so they do not trigger
        ' extra loads; only user changes do.
        If Not sender.Focused Then Exit Sub
        ' Only a range change recomputes the dates; a status change reloads with the current
        ' dates.
        If sender Is C_RANGE Then CustomModule.LoadSysDateRange(C_RANGE, D_F, D_T)
        Call Load_Data()
    End Sub

    Public Sub txtSearch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = Chr(13) Then Call Load_Data()
    End Sub

    Public Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_VEN.Click
        If sender Is B_VEN Then
            With New DIALOG
                ' An id containing "AP-" searches vendors; any other id searches customers.
                If ModuleId.Contains("AP-") Then .Pro_ProcedureName = "AME_PRO_DIALOG_MT_VEN" Else .Pro_ProcedureName = "AME_PRO_DIALOG_MT_CUS"
                .Pro_Param.Add(T_VEN.Text.Trim) : .Pro_Param.Add("TRUE")
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    With .dgv.SelectedRows(0)
                        ' Cells 0 and 1 of the selected row give the id and the name.
                        T_VEN.Text = .Cells(0).Value : T_VEN_NAME.Text = .Cells(1).Value
                        Call Load_Data()
                    End With
                End If
                .Dispose()
            End With
        End If
    End Sub

    ''' <summary>
    ''' On Enter, embeds a SHOW form as a child control just below the text box, stretching to the
    ''' grid's right edge.
    ''' </summary>
    Public Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles T_VEN.KeyPress
        Try
            If e.KeyChar = Chr(13) Then

                Dim frm As New SHOW
                With frm
                    .TopLevel = False
                    .Pro_TextBox = sender
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                    .Location = New Point(sender.Left, sender.Bottom - 1)
                    .Width = DGV.Right - sender.Left

                    Dim grid As CustomDataGridView = TryCast(.Controls("dgv"), CustomDataGridView)
                    AddHandler .FormClosing, AddressOf Temp_Form_Closing
                    AddHandler grid.CellDoubleClick, AddressOf Temp_GridView_CellDoubleClick
                    AddHandler grid.KeyDown, AddressOf Temp_GridView_KeyDown

                    If sender Is T_VEN Then : CTRL = CTRL_KEYPRESS.T_VEN
                        If ModuleId.Contains("AP-") Then .Pro_ProcedureName = "AME_PRO_DIALOG_MT_VEN" Else .Pro_ProcedureName = "AME_PRO_DIALOG_MT_CUS"
                        .Pro_Param.Add(T_VEN.Text.Trim) : .Pro_Param.Add("TRUE")
                    End If

                    Controls.Add(frm) : .BringToFront() : .Show()
                    .DGV.Focus()
                    ' No rows closes the lookup with a warning, one row is taken at once, and more
                    ' rows wait for the user's choice.
                    Select Case .DGV.RowCount
                        Case 0 : .Close() : Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_NOT_FOU)
                        Case 1 : DoubleClick_KeyPress(grid)
                    End Select
                End With
            End If
        Catch ex As Exception : Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub

    Public Sub Temp_GridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Header clicks report index -1 and are ignored.
        If e.RowIndex <> -1 And e.ColumnIndex <> -1 Then DoubleClick_KeyPress(sender)
    End Sub

    Public Sub Temp_GridView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Enter : Call DoubleClick_KeyPress(sender)
        End Select
    End Sub

    Public Sub Temp_Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Select Case CTRL
            ' Sends focus back to the box that opened the lookup.
            Case CTRL_KEYPRESS.T_VEN : T_VEN.Focus()
        End Select
    End Sub

    Public Sub DoubleClick_KeyPress(ByVal sender As Object)

        ' Finds the embedded lookup by its control name "SHOW" so it can be closed after the pick.
        Dim ShowForm As Form = TryCast(Me.Controls("SHOW"), Form)
        Dim dgv As CustomDataGridView = TryCast(sender, CustomDataGridView)

        If dgv.SelectedRows.Count > 0 Then
            With dgv.SelectedRows(0)
                Select Case CTRL
                    Case CTRL_KEYPRESS.T_VEN
                        T_VEN.Text = .Cells(0).Value : T_VEN_NAME.Text = .Cells(1).Value
                        Call Load_Data() : ShowForm.Close()
                End Select
            End With
        End If
    End Sub

#Region "Helper"

    ''' <summary>
    ''' Set only in TextBox_KeyPress; the selection and closing handlers branch on it.
    ''' </summary>
    Private CTRL As CTRL_KEYPRESS

    Property Param As List(Of Object)

    ''' <summary>
    ''' Matched exactly in Load_Form and by the "AP-" and "AR-" substrings elsewhere, and also sent
    ''' to the procedure as P1.
    ''' </summary>
    Property ModuleId As String

#End Region

End Class
