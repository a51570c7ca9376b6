' A lookup dialog that runs a caller-chosen stored procedure and shows its result in a paged grid,
' searchable by a chosen column and, when configured, by a date range. The caller sets the
' properties before showing the form. On load, Intitial_Criteria reads the layout settings from
' AME_PRO_LOAD_DIALOG, and then Refresh_Data(1) fills the grid. The search box and the paging
' buttons write the trimmed search text into Param(0) and call Refresh_Data again. Refresh_Data
' selects the row index the procedure returns, and LoadImage may add a thumbnail column. The
' caller reads DialogResult: OK for a selection, Cancel for close, Yes for add new.
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.IO

Public Class DIALOG

    ''' <summary>
    ''' Only stored here and returned through ControlTextBox; none of the shown code reads it.
    ''' </summary>
    Dim T As TextBox
    Dim ProcedureName As String
    Dim Column As String
    Dim AllStatus As Boolean
    Dim AddNew As Boolean
    ''' <summary>
    ''' Sent to the procedure as P1, P2, … in list order. Slot 0 is overwritten with the search text
    ''' before every search or page move, so the list must hold at least one element.
    ''' </summary>
    Dim Param As New List(Of Object)

    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Criteria must load first because they decide whether C_RANGE is visible, and Refresh_Data
    ''' uses that to choose which parameters to send.
    ''' </summary>
    Sub Load_Form(s As Object, e As EventArgs) Handles MyBase.Load
        Call MyIcon(Me)
        Call Intitial_Criteria()
        Call Refresh_Data(1)
    End Sub

    ''' <summary>
    ''' After a search column is chosen, focus returns to the search box so the user can type right
    ''' away.
    ''' </summary>
    Sub cboSearch_SelectedIndexChanged(sender As Object, e As EventArgs) Handles C_SB.SelectedIndexChanged
        T_SV.Focus()
    End Sub

    Sub C_RANGE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles C_RANGE.SelectedIndexChanged
        Call LoadSysDateRange(C_RANGE, D_F, D_T)
    End Sub

    Sub DataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles dgv.SelectionChanged
        If dgv.SelectedRows.Count > 0 Then
            ' Row position is 1-based, and the page number is whatever txtR currently shows.
            lblR.Text = "Record " & dgv.SelectedCells.Item(0).RowIndex + 1 & " of " & dgv.RowCount & " in page " & txtR.Text
        Else
            lblR.Text = "No record found."
        End If
    End Sub


    Sub DataGridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv.CellDoubleClick
        ' A RowIndex of -1 means the column header was double-clicked, which must not confirm a
        ' selection.
        If e.RowIndex = -1 Then
            Exit Sub
        End If
        btnSelect.PerformClick()
    End Sub


    Sub DataGridView_KeyUp(sender As Object, e As KeyEventArgs) Handles dgv.KeyUp
        Select Case e.KeyCode
            ' Enter in the grid confirms the current row, the same as pressing Select.
            Case Keys.Enter
                btnSelect.PerformClick()
                e.SuppressKeyPress = True
        End Select
    End Sub

    ''' <summary>
    ''' Select and Close share this handler. Setting DialogResult on a modal form closes it, and the
    ''' caller tells the two apart by OK or Cancel.
    ''' </summary>
    Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click, btnClose.Click
        If sender Is btnSelect Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Sub txtSearch_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles T_SV.KeyPress
        ' Chr(13) is Enter. The search runs with page mode 2 and the default offset of 0.
        If e.KeyChar = Chr(13) Then
            Param(0) = T_SV.Text.Trim
            Call Refresh_Data(2)
        End If
    End Sub

    Sub K_IMG_CheckedChanged(sender As Object, e As EventArgs) Handles K_IMG.CheckedChanged
        ' Only a user click on the focused checkbox writes the preference. When Intitial_Criteria
        ' sets Checked in code, this handler returns here without touching the table.
        If Not K_IMG.Focused Then : Exit Sub : End If

        Select Case ProcedureName
            Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA"
                ' Deleting before inserting keeps at most one ame_user_img row per user and folder
                ' name, and leaves none once the box is unchecked.
                Call DeleteTable("ame_user_img", "var_id", "=", UID, "AND", "var_name", "=", "MT_ITE")
                If K_IMG.Checked Then : Call InsertTable("ame_user_img", "var_id", UID, "var_name", "MT_ITE") : End If
            Case "AME_PRO_DIALOG_MT_EMP"
                Call DeleteTable("ame_user_img", "var_id", "=", UID, "AND", "var_name", "=", "MT_EMP")
                If K_IMG.Checked Then : Call InsertTable("ame_user_img", "var_id", UID, "var_name", "MT_EMP") : End If
            Case "AME_PRO_DIALOG_MT_VEN"
                Call DeleteTable("ame_user_img", "var_id", "=", UID, "AND", "var_name", "=", "MT_VEN")
                If K_IMG.Checked Then : Call InsertTable("ame_user_img", "var_id", UID, "var_name", "MT_VEN") : End If
            Case "AME_PRO_DIALOG_MT_CUS"
                Call DeleteTable("ame_user_img", "var_id", "=", UID, "AND", "var_name", "=", "MT_CUS")
                If K_IMG.Checked Then : Call InsertTable("ame_user_img", "var_id", UID, "var_name", "MT_CUS") : End If
        End Select
        ' Rebuilds the image column at once, so toggling the checkbox shows or hides thumbnails
        ' without a new query.
        Call LoadImage()
    End Sub

    ''' <summary>
    ''' txtR holds the current page number. First, Previous and Next set txtR themselves and use
    ''' page mode 3, so Refresh_Data leaves txtR alone. Last uses mode 4 and lets the procedure's
    ''' returned page number fill txtR.
    ''' </summary>
    Sub Pagination_Click(sender As System.Object, e As System.EventArgs) Handles btnN.Click, btnF.Click, btnP.Click, btnL.Click
        Param(0) = T_SV.Text.Trim

        Select Case True
            Case sender Is btnF
                ' Val gives 0 for empty or non-numeric text. First skips the query only when the
                ' page is already 1, and then calls with the default offset 0.
                If Val(txtR.Text) = 1 Then : Exit Sub : End If
                txtR.Text = 1
                Call Refresh_Data(3)
            Case sender Is btnP
                If Val(txtR.Text) <= 1 Then : Exit Sub : End If
                ' On page 3, Previous sets txtR to 2 and requests mode 3 with offset 2.
                txtR.Text = Val(txtR.Text) - 1
                Call Refresh_Data(3, Val(txtR.Text))
            Case sender Is btnN
                ' Next is refused when the page text reads as 0 or less. No upper limit is checked
                ' here.
                If Val(txtR.Text) <= 0 Then : Exit Sub : End If
                txtR.Text = Val(txtR.Text) + (1)
                Call Refresh_Data(3, Val(txtR.Text))
            Case sender Is btnL
                Call Refresh_Data(4, Val(txtR.Text))
        End Select
    End Sub

    Sub Intitial_Criteria()
        Try
            ' Row 0 of table 0 holds the search-column list in column 0 and the date-range setting
            ' in column 1. Table 1 is read only when date filtering is on.
            Dim ResultSet As DataSet = GetProcedure("AME_PRO_LOAD_DIALOG", "P1", ProcedureName)
            Dim drow As DataRow = ResultSet.Tables(0).Rows(0)

            ' Column 0 is a semicolon-separated list, and each part becomes one choice in the
            ' search-column combo.
            C_SB.DataSource = drow(0).ToString.Split(";"c).ToArray

            If drow(1) = "" Then

                ' An empty date setting hides the date controls. The search box and its label then
                ' move up into that row.
                Call VisibleCtrl(False, L_RANGE, C_RANGE, L_T, D_F, D_T)

                T_SV.Location = New Point(T_SV.Location.X, D_F.Location.Y)
                L_SB.Location = L_RANGE.Location
                C_SB.Location = C_RANGE.Location

                ' The grid moves up by the search box height plus 6, and grows by the same amount,
                ' so its bottom edge stays where it was.
                dgv.Location = New Point(dgv.Location.X, T_SV.Location.Y + T_SV.Height + 6)
                dgv.Height = dgv.Height + (T_SV.Height + 6)

                B_ADD.Visible = AddNew

                Select Case ProcedureName
                    Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA", "AME_PRO_DIALOG_MT_EMP", "AME_PRO_DIALOG_MT_VEN", "AME_PRO_DIALOG_MT_CUS"
                        K_IMG.Visible = True
                        K_IMG.Location = New Point(K_IMG.Location.X, D_F.Location.Y + 3)

                        Dim FolderName As String
                        ' Pro_ProcedureName returns ProcedureName, so the folder name follows the
                        ' same procedure as the outer Select.
                        Select Case Pro_ProcedureName
                            Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA"
                                FolderName = "MT_ITE"
                            Case "AME_PRO_DIALOG_MT_EMP"
                                FolderName = "MT_EMP"
                            Case "AME_PRO_DIALOG_MT_VEN"
                                FolderName = "MT_VEN"
                            Case "AME_PRO_DIALOG_MT_CUS"
                                FolderName = "MT_CUS"
                            Case Else
                                FolderName = "MT_ITE"
                        End Select

                        Dim dt As DataTable = GetTable("ame_user_img", "var_id", , New Object() {"var_id", "=", UID, "AND", "var_name", "=", FolderName})
                        ' A stored ame_user_img row for this user and folder means images were
                        ' switched on before, so the box starts checked.
                        If dt.Rows.Count > 0 Then : K_IMG.Checked = True : End If

                    Case Else
                        K_IMG.Visible = False
                        ' Without the checkbox, the search box widens until it reaches the grid's
                        ' right edge.
                        T_SV.Width = T_SV.Width + (dgv.Right - T_SV.Right)
                End Select

                ' SendKeys queues a Tab that moves focus one stop along the tab order once the
                ' form processes input. The date layout below sends two Tabs.
                SendKeys.Send("{TAB}")
            Else
                Call LoadSysType("POST", {C_RANGE}, "DATE_RANGE")
                ' Fills C_RANGE from the DATE_RANGE system type and selects the first entry. Its
                ' SelectedIndexChanged handler can then set the dates through LoadSysDateRange.
                C_RANGE.SelectedIndex = 0

                ' The procedure's second table supplies the starting from and to dates, which
                ' replace any dates set by the range selection above.
                D_F.Value = ResultSet.Tables(1).Rows(0)(0)
                D_T.Value = ResultSet.Tables(1).Rows(0)(1)

                B_ADD.Visible = AddNew
                K_IMG.Visible = False
                T_SV.Width = T_SV.Width + (dgv.Right - T_SV.Right)

                SendKeys.Send("{TAB}")
                SendKeys.Send("{TAB}")
            End If

        Catch ex As Exception
            Call Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one flat array of alternating names and values: the base criteria, then one "Pn" pair
    ''' per Param entry. PageMode goes in as tin_count and Offset as int_offset. For example, with
    ''' no date range and Param {"abc","X"} on an item procedure, the array ends
    ''' "P1","abc","P2","X","P3","FALSE", giving 12 elements.
    ''' </summary>
    Sub Refresh_Data(PageMode As Integer, Optional Offset As Integer = 0)
        Try
            Dim Col As Object() = Nothing
            Dim OriginalLength As Integer
            Dim PairOffset As Integer
            Dim Position As Integer

            If C_RANGE.Visible Then
                Col = {"int_offset", Offset, "tin_count", PageMode, "var_column", C_SB.Text.Trim, "var_range", C_RANGE.Text.Trim, "dat_df", D_F.Value, "dat_dt", D_T.Value}
                OriginalLength = 12
            Else
                Col = {"int_offset", Offset, "tin_count", PageMode, "var_column", C_SB.Text.Trim}
                OriginalLength = 6
            End If

            Select Case ProcedureName
                Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA", "AME_PRO_DIALOG_MT_EMP"
                    ' Param is the caller's list, so the appended "FALSE" stays. Later calls see
                    ' three entries and do not add it again.
                    If Param.Count = 2 Then : Param.Add("FALSE") : End If
            End Select

            ' PairOffset and Position are locals that start at 0 on each call. The lambda advances
            ' them by 2 and 1 for each entry, filling the slots added by the resize.
            Array.Resize(Col, Col.Length + Param.Count * 2)
            Param.ForEach(Sub(P)
                              Col(OriginalLength + PairOffset) = "P" & Position + 1
                              Col(OriginalLength + PairOffset + 1) = P
                              PairOffset += 2
                              Position += 1
                          End Sub)

            Dim ResultSet As DataSet = GetProcedure(ProcedureName, Col)

            ' Row 0 of table 0 gives the row index to select in item 0 and the page number in item
            ' 1. If that table is empty, the Catch below reports the exception.
            Dim TIN_R As Integer = ResultSet.Tables(0).AsEnumerable.ElementAtOrDefault(0).Item(0)

            If AllStatus Then
                ' Inserts an "All" row at the top. Every returned row moves down one place, so the
                ' index is shifted by 1, and a negative index means the first row (All) is
                ' selected.
                Dim DR0 As DataRow = ResultSet.Tables(1).NewRow()
                DR0(0) = "All"
                ResultSet.Tables(1).Rows.InsertAt(DR0, 0)
                If TIN_R <= -1 Then
                    TIN_R = 0
                Else
                    TIN_R += 1
                End If

            ElseIf UserLinkEmployee Then

                ' Each row is inserted at position 0, so they end up ordered SYS1 through SYS5
                ' from the top. Five rows are added, so the index shifts by 5; for example, a
                ' returned index of 2 becomes 7. Table 1 needs at least two columns for these
                ' rows.
                Dim dr1 As DataRow = ResultSet.Tables(1).NewRow()
                dr1(0) = "SYS5"
                dr1(1) = "Approval"
                ResultSet.Tables(1).Rows.InsertAt(dr1, 0)

                Dim dr As DataRow = ResultSet.Tables(1).NewRow()
                dr(0) = "SYS4"
                dr(1) = "Last Posted/Reposted User"
                ResultSet.Tables(1).Rows.InsertAt(dr, 0)

                Dim dr2 As DataRow = ResultSet.Tables(1).NewRow()
                dr2(0) = "SYS3"
                dr2(1) = "Last Modified User"
                ResultSet.Tables(1).Rows.InsertAt(dr2, 0)

                Dim dr3 As DataRow = ResultSet.Tables(1).NewRow()
                dr3(0) = "SYS2"
                dr3(1) = "Created User"
                ResultSet.Tables(1).Rows.InsertAt(dr3, 0)

                Dim dr4 As DataRow = ResultSet.Tables(1).NewRow()
                dr4(0) = "SYS1"
                dr4(1) = "Current User"
                ResultSet.Tables(1).Rows.InsertAt(dr4, 0)

                If TIN_R <= -1 Then
                    TIN_R = 0
                Else
                    TIN_R += 5
                End If
            Else
                ' With no extra rows, a negative index simply selects the first row.
                If TIN_R <= -1 Then : TIN_R = 0 : End If
            End If

            Dim PageNo As Integer = ResultSet.Tables(0).AsEnumerable.ElementAtOrDefault(0).Item(1)
            ' In mode 3 the paging buttons have already written the page number, so the returned
            ' page would overwrite it.
            If PageMode <> 3 Then : txtR.Text = PageNo : End If

            dgv.DataSource = ResultSet.Tables(1)
            dgv.Columns.Cast(Of DataGridViewColumn).ToList.ForEach(Sub(c)
                                                                       ' Dates show as day-month-year. Integer, Double and
                                                                       ' Decimal columns show two decimals and are
                                                                       ' right-aligned. Boolean columns are centered.
                                                                       Select Case c.ValueType
                                                                           Case GetType(Date) : c.DefaultCellStyle.Format = "dd-MMM-yyyy"
                                                                           Case GetType(Integer), GetType(Double), GetType(Decimal)
                                                                               c.DefaultCellStyle.Format = "N2"
                                                                               c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                                                                               c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                                                           Case GetType(Boolean)
                                                                               c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                                                               c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                                                       End Select
                                                                   End Sub)

            ' The index is used only if it falls inside the grid, so an index past the last row
            ' leaves the default current cell.
            If TIN_R < dgv.RowCount Then
                dgv.CurrentCell = dgv(0, TIN_R)
            End If
            If dgv.SelectedRows.Count > 0 Then
                lblR.Text = "Record " & dgv.SelectedCells.Item(0).RowIndex + 1 & " of " & dgv.RowCount & " in page " & txtR.Text
            Else
                lblR.Text = "No record found."
            End If

            If dgv.SelectedRows.Count > 0 Then

                ' When the last row is selected, the scroll position is not changed.
                If dgv.SelectedRows(0).Index < dgv.RowCount - 1 Then
                    ' HalfVisible is half the visible rows. Scrolling happens only when the selection
                    ' falls outside the middle band. The selected row is then placed about HalfVisible
                    ' rows below the top: with 20 rows visible, selecting row 35 puts row 25 at the top.
                    Dim HalfVisible As Integer = dgv.DisplayedRowCount(False) / 2
                    ' VB's "/" gives a Double, and assigning it to an Integer rounds half to even.
                    ' So 21 displayed rows give a HalfVisible of 10, and 23 give 12.
                    If dgv.FirstDisplayedScrollingRowIndex + HalfVisible <= dgv.SelectedRows(0).Index AndAlso _
                        dgv.FirstDisplayedScrollingRowIndex + dgv.DisplayedRowCount(False) - HalfVisible > dgv.SelectedRows(0).Index Then
                    Else
                        ' scroll
                        Dim idx = dgv.SelectedRows(0).Index
                        ' Near the top, the subtraction would go negative, so the first displayed
                        ' row is clamped to 0.
                        idx = Math.Max(idx - HalfVisible, 0)
                        dgv.FirstDisplayedScrollingRowIndex = idx
                    End If
                End If

            End If
            ' Sizing runs before LoadImage adds its column, so the image column keeps its own
            ' width.
            dgv.AutoResizeColumns()

            Call LoadImage()
        Catch ex As Exception
            Call Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only for the five image-capable procedures. Any existing "Image" column is removed
    ''' first, so repeated refreshes or toggles never stack columns. A new one is added only while
    ''' the user's preference row exists. The file names come from the grid's "Image Name" column,
    ''' and the image root comes from the IMG_PATH entry in ame_sys_config.
    ''' </summary>
    Sub LoadImage()

        Select Case ProcedureName
            Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA", "AME_PRO_DIALOG_MT_EMP", "AME_PRO_DIALOG_MT_VEN", "AME_PRO_DIALOG_MT_CUS"
                Dim FolderName As String

                Select Case Pro_ProcedureName
                    Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA"
                        FolderName = "MT_ITE"
                    Case "AME_PRO_DIALOG_MT_EMP"
                        FolderName = "MT_EMP"
                    Case "AME_PRO_DIALOG_MT_VEN"
                        FolderName = "MT_VEN"
                    Case "AME_PRO_DIALOG_MT_CUS"
                        FolderName = "MT_CUS"
                    Case Else
                        FolderName = "MT_ITE"
                End Select

                dgv.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Name = "Image").ToList.ForEach(Sub(c) dgv.Columns.Remove(c))

                Dim dt As DataTable = GetTable("ame_user_img", "var_id", , New Object() {"var_id", "=", UID, "AND", "var_name", "=", FolderName})
                If dt.Rows.Count > 0 Then

                    Dim ImgColumn As New DataGridViewImageColumn()
                    ImgColumn.Name = "Image"
                    ImgColumn.HeaderText = ""
                    ' Added last but shown first, because DisplayIndex 0 sets its place on screen
                    ' and not in the Columns collection.
                    ImgColumn.DisplayIndex = 0
                    ImgColumn.ImageLayout = DataGridViewImageCellLayout.Zoom
                    dgv.Columns.Add(ImgColumn)

                    Dim ImgPath As String = GetTable("ame_sys_config", "COALESCE(var_name,'')", , New Object() {"var_id", "=", "IMG_PATH"}).AsEnumerable.ElementAtOrDefault(0).Item(0)

                    If DirectoryExists(ImgPath) Then
                        Dim ThumbImgPath As String

                        dgv.Rows.Cast(Of DataGridViewRow).ToList.ForEach(
                            Sub(rr)
                                If NullOK(rr.Cells("Image Name").Value) <> "" Then
                                    ' For root R, the item folder and a.jpg, the thumbnail is
                                    ' R\MT_ITE\thumb\a.jpg and the source is R\MT_ITE\a.jpg.
                                    ThumbImgPath = ImgPath & "\" & FolderName & "\thumb\" & rr.Cells("Image Name").Value
                                    Dim SourcePath As String = ImgPath & "\" & FolderName & "\" & rr.Cells("Image Name").Value

                                    If FileExists(ThumbImgPath) Then
                                        rr.Cells("Image").Value = Me.GetImage(ThumbImgPath)
                                        ' Only rows that receive a thumbnail are made 60 pixels
                                        ' tall; other rows keep their default height.
                                        rr.Height = 60
                                    Else
                                        ' A missing thumbnail is created from the source image
                                        ' through ResizeImage, with the size argument 100 and a
                                        ' watermark file in the image root. The thumb folder is
                                        ' created if needed. Rows with no source file get no
                                        ' image.
                                        If FileExists(ImgPath & "\" & FolderName & "\" & rr.Cells("Image Name").Value) Then

                                            Dim ThumbPath As String = ImgPath & "\" & FolderName & "\thumb"
                                            If Not DirectoryExists(ThumbPath) Then
                                                My.Computer.FileSystem.CreateDirectory(ThumbPath)
                                            End If
                                            ResizeImage(SourcePath, ThumbImgPath, 100, ImgPath & "\MimetixWaterMark.png")
                                            rr.Cells("Image").Value = Me.GetImage(ThumbImgPath)
                                            rr.Height = 60
                                        End If
                                    End If
                                End If
                            End Sub)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Copies the loaded image into a new Bitmap before the Using block disposes the original.
    ''' Image.FromFile keeps its file locked while alive, so the copy lets thumbnails be replaced or
    ''' deleted later.
    ''' </summary>
    Function GetImage(path As String) As Image
        Using bmpTemp As Image = System.Drawing.Image.FromFile(path.Replace("\", "/"))
            Return New Bitmap(bmpTemp)
        End Using
    End Function

    Public Property ControlTextBox As TextBox
        Get
            Return T
        End Get
        Set(v As TextBox)
            T = v
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads, because the criteria lookup, the data query, the image
    ''' folder and the image preference all depend on it.
    ''' </summary>
    Public Property Pro_ProcedureName As String
        Get
            Return ProcedureName
        End Get
        Set(v As String)
            ProcedureName = v
        End Set
    End Property

    Public Property Pro_Column As String
        Get
            Return Column
        End Get
        Set(v As String)
            Column = v
        End Set
    End Property

    ''' <summary>
    ''' When true, Refresh_Data puts an "All" row at the top of every result.
    ''' </summary>
    Public Property Pro_AllStatus As Boolean
        Get
            Return AllStatus
        End Get
        Set(v As Boolean)
            AllStatus = v
        End Set
    End Property

    ''' <summary>
    ''' Shows the add-new button, which closes the dialog with DialogResult Yes.
    ''' </summary>
    Public Property Pro_AddNew As Boolean
        Get
            Return AddNew
        End Get
        Set(v As Boolean)
            AddNew = v
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's list itself, not a copy, so the search text and any appended
    ''' "FALSE" are visible to the caller afterwards.
    ''' </summary>
    Public Property Pro_Param As List(Of Object)
        Get
            Return Param
        End Get
        Set(v As List(Of Object))
            Param = v
        End Set
    End Property

    ''' <summary>
    ''' When true and AllStatus is false, five SYS rows are placed at the top of every result.
    ''' </summary>
    Public Property UserLinkEmployee As Boolean

    Sub B_ADD_Click(sender As Object, e As EventArgs) Handles B_ADD.Click
        ' Yes tells the caller to start adding a new record, which differs from OK for picking an
        ' existing one.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

End Class
