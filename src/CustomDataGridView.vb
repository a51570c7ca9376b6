' Extends DataGridView with keyboard remapping, per-column numeric input filtering, a floating
' image button over the current cell, header check boxes for unnamed columns, optional row numbers
' and automatic removal of empty rows. Column behaviour is driven by index arrays. Those arrays
' are set to empty in InitialDataGridView. They are applied as column types and formats while row
' 0 is post-painted, and OnKeyPressCell reads them, hooked to the editing TextBox in
' OnEditingControlShowing. Painting also drives layout: row painting repositions the button
' through ResetButton, and header painting creates, places or hides the check boxes, which are
' named by their column index. Every cell value change, from the user or from code here, runs
' RemoveRowNothing.
Imports System.ComponentModel
Public Class CustomDataGridView : Inherits DataGridView

    ''' <summary>
    ''' Backing field read by OnKeyDown, where Delete clears the values of all selected cells when
    ''' it is True.
    ''' </summary>
    Private att_AllowUserToDeleteCells As Boolean
    <DefaultValue(False)>
    Public Property IsAllowUserToDeleteCells() As Boolean
        Get
            Return att_AllowUserToDeleteCells
        End Get
        Set(ByVal value As Boolean)
            att_AllowUserToDeleteCells = value
        End Set
    End Property
    ''' <summary>
    ''' Commits a value typed into the last row. Rows.Add inserts above the uncommitted new row.
    ''' With rows 0, 1 and new row 2, and the current cell in row 2, the added row becomes index 2,
    ''' the new row moves to 3 and RowCount becomes 4. The current cell moves to row 2 (RowCount -
    ''' 2), takes the value from row 3 in the same column, and that new-row cell is cleared.
    ''' </summary>
    Public Sub Auto_NewRow()
        If IsNothing(Me.CurrentCell) Then Exit Sub
        If Me.CurrentCell.RowIndex = Me.RowCount - 1 And Me.AllowUserToAddRows = True Then
            Dim CurrentColIndex As Integer = Me.CurrentCell.ColumnIndex
            Me.Rows.Add()
            Me.CurrentCell = Me.Rows(Me.RowCount - 2).Cells(CurrentColIndex)
            Me.Rows(Me.RowCount - 2).Cells(Me.CurrentCell.ColumnIndex).Value = Me.Rows(Me.RowCount - 1).Cells(Me.CurrentCell.ColumnIndex).Value
            If Me.NewRowIndex = Me.RowCount - 1 Then
                Me.Rows(Me.NewRowIndex).Cells(Me.CurrentCell.ColumnIndex).Value = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks rows from the bottom up so that RemoveAt does not shift rows that are still to be
    ''' checked. A row keeps its place only if some non-image column holds a value that is not
    ''' DBNull, not Nothing or empty, and, for Boolean cells, not False.
    ''' </summary>
    Public Sub RemoveRowNothing()
        For I As Integer = Me.RowCount - 1 To 0 Step -1
            Dim HaveData As Boolean = False
            For Each C As DataGridViewColumn In Me.Columns
                If TypeOf C Is DataGridViewImageColumn Then Continue For
                If IsDBNull(Me(C.Index, I).Value) = True Then Continue For
                ' With late binding the value is tested through its string form, so Nothing and ""
                ' both count as no data.
                If String.IsNullOrEmpty(Me(C.Index, I).Value) = True Then Continue For
                ' An unticked Boolean cell does not count as data, so a row holding only unticked
                ' checks and blank text is removed.
                If Me(C.Index, I).ValueType Is GetType(Boolean) Then
                    If CBool(Me(C.Index, I).Value) = True Then
                        HaveData = True
                        Exit For
                    End If
                Else
                    HaveData = True
                    Exit For
                End If
            Next
            If HaveData = False Then
                ' The grid's uncommitted new row cannot be removed, so it is skipped even when
                ' blank.
                If I <> Me.NewRowIndex Then Me.Rows.RemoveAt(I)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Styles and empty index arrays are set before the button exists; the button is then created
    ''' hidden and added as a child control.
    ''' </summary>
    Public Sub New()
        InitialDataGridView()
        InitialButton()
        Me.DoubleBuffered = True
    End Sub
    ''' <summary>
    ''' Sets look and behaviour defaults and resets every index array to an empty array. The Length
    ''' checks elsewhere depend on those arrays not being Nothing; calling this again discards any
    ''' configured indexes.
    ''' </summary>
    Public Sub InitialDataGridView()
        Me.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        Me.AllowUserToResizeRows = False : Me.AllowUserToDeleteRows = False
        Me.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        Me.ShowEditingIcon = False
        Me.BackgroundColor = Color.White
        Me.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
        ' Mono fills no unset colour of these styles from the defaults, so the colours are given.
        Me.ColumnHeadersDefaultCellStyle = New System.Windows.Forms.DataGridViewCellStyle() With {.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular), .Alignment = DataGridViewContentAlignment.MiddleLeft, .ForeColor = SystemColors.ControlText}
        Me.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
        Me.BorderStyle = BorderStyle.Fixed3D
        Me.RowTemplate.Height = 23
        Me.GridColor = SystemColors.Control
        Me.RowHeadersDefaultCellStyle = New System.Windows.Forms.DataGridViewCellStyle() With {.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular), .ForeColor = SystemColors.ControlText}
        Me.RowHeadersDefaultCellStyle.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.DefaultCellStyle = New System.Windows.Forms.DataGridViewCellStyle() With {.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular), .ForeColor = SystemColors.ControlText, .BackColor = SystemColors.Window, .SelectionForeColor = SystemColors.HighlightText, .SelectionBackColor = SystemColors.Highlight}
        att_IsNumberIntegerFormatIndex = {}
        att_IsNumberDoubleFormatIndex = {}
        att_IsNumberIntegerIndex = {}
        att_IsNumberDoubleIndex = {}
        att_ShowButtonIndex = {}
    End Sub
    ''' <summary>
    ''' Image that ResetButton copies onto the floating button each time it places the button.
    ''' </summary>
    Private att_Image As Image
    <DefaultValue(False)>
    Public Property ShowButtonImage() As Image
        Get
            Return att_Image
        End Get
        Set(ByVal value As Image)
            att_Image = value
        End Set
    End Property
    Private att_IsRowNumber As Boolean
    <DefaultValue(False)>
    Public Property IsDisplayRowNumber() As Boolean
        Get
            Return att_IsRowNumber
        End Get
        Set(ByVal value As Boolean)
            att_IsRowNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Column indexes in which the floating button appears over the current cell; ResetButton reads
    ''' them.
    ''' </summary>
    Private att_ShowButtonIndex() As Integer
    <System.ComponentModel.DefaultValue(New Object() {})>
    Public Property ShowButtonIndex() As Integer()
        Get
            Return att_ShowButtonIndex
        End Get
        Set(ByVal value() As Integer)
            att_ShowButtonIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Master switch for the floating button; when False, ResetButton keeps the button hidden.
    ''' </summary>
    Private att_ShowButton As Boolean = True
    <System.ComponentModel.DefaultValue(True)>
    Public Property ShowButton() As Boolean
        Get
            Return att_ShowButton
        End Get
        Set(ByVal value As Boolean)
            att_ShowButton = value
        End Set
    End Property
    ''' <summary>
    ''' Format strings paired by position with IsNumberIntegerIndex: entry V formats column
    ''' IsNumberIntegerIndex(V), so this array must be at least as long.
    ''' </summary>
    Private att_IsNumberIntegerFormatIndex() As String
    Public Property IsNumberIntegerFormatIndex() As String()
        Get
            Return att_IsNumberIntegerFormatIndex
        End Get
        Set(ByVal value() As String)
            att_IsNumberIntegerFormatIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Columns whose editor accepts only digits and Backspace, and which are typed as Integer when
    ''' row 0 paints.
    ''' </summary>
    Private att_IsNumberIntegerIndex() As Integer
    Public Property IsNumberIntegerIndex() As Integer()
        Get
            Return att_IsNumberIntegerIndex
        End Get
        Set(ByVal value() As Integer)
            att_IsNumberIntegerIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Format strings paired by position with IsNumberDoubleIndex, in the same way as the integer
    ''' formats.
    ''' </summary>
    Private att_IsNumberDoubleFormatIndex() As String
    Public Property IsNumberDoubleFormatIndex() As String()
        Get
            Return att_IsNumberDoubleFormatIndex
        End Get
        Set(ByVal value() As String)
            att_IsNumberDoubleFormatIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Columns whose editor accepts a signed decimal, and which are typed as Double when row 0
    ''' paints.
    ''' </summary>
    Private att_IsNumberDoubleIndex() As Integer
    Public Property IsNumberDoubleIndex() As Integer()
        Get
            Return att_IsNumberDoubleIndex
        End Get
        Set(ByVal value() As Integer)
            att_IsNumberDoubleIndex = value
        End Set
    End Property
    ''' <summary>
    ''' This also fires for values set by Auto_NewRow, the Delete key and CheckBoxMouseClick, so a
    ''' row emptied by any of them is removed straight away.
    ''' </summary>
    Protected Overrides Sub OnCellValueChanged(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellValueChanged(e)
        RemoveRowNothing()
    End Sub
    Protected Overrides Sub OnCellContentClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellContentClick(e)
        ' A column's header check box is the child control named by that column's index. EndEdit
        ' commits the clicked check first, so the count below sees the new value.
        If Not IsNothing(TryCast(Me.Controls(e.ColumnIndex.ToString), CheckBox)) Then
            EndEdit()
            ' The header box ends up ticked only when the number of ticked rows equals the number
            ' of rows, the new row left out of both; any other count unticks it.
            If Me.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow And r.Cells(e.ColumnIndex).Value = True).Count = Me.RowCount - If(Me.NewRowIndex = -1, 0, 1) Then
                TryCast(Me.Controls(e.ColumnIndex.ToString), CheckBox).Checked = True
            Else
                TryCast(Me.Controls(e.ColumnIndex.ToString), CheckBox).Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Repeats the content-click synchronisation, so a double-click on a check cell also leaves the
    ''' header box matching the rows.
    ''' </summary>
    Protected Overrides Sub OnCellContentDoubleClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnCellContentDoubleClick(e)
        If Not IsNothing(TryCast(Me.Controls(e.ColumnIndex.ToString), CheckBox)) Then
            EndEdit()
            If Me.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow And r.Cells(e.ColumnIndex).Value = True).Count = Me.RowCount - If(Me.NewRowIndex = -1, 0, 1) Then
                TryCast(Me.Controls(e.ColumnIndex.ToString), CheckBox).Checked = True
            Else
                TryCast(Me.Controls(e.ColumnIndex.ToString), CheckBox).Checked = False
            End If
        End If

    End Sub

    Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        If e.KeyCode = Keys.Enter Then
            ' Enter is swallowed and raised on the grid as an F12 key-down (under Mono SendKeys
            ' reaches no grid). ProcessDialogKey does the same, so both the grid path and the
            ' editing-control path map it.
            OnKeyDown(New KeyEventArgs(Keys.F12)) : Return True
        ElseIf e.KeyCode = Keys.Tab Then
            If Not IsNothing(Me.CurrentCell) Then
                ' On the last visible column Tab goes through ProcessTabKey; elsewhere it moves
                ' one cell right. (Mono's GetLastColumn finds no column by the Visible state.)
                Dim LastVisibleColumnIndex As Integer = Me.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Last.Index
                If Me.CurrentCell.ColumnIndex = LastVisibleColumnIndex Then
                    ProcessTabKey(e.KeyData) : Return True
                Else
                    ProcessRightKey(e.KeyData) : Return True
                End If
            End If
        End If
        ' Keys other than Enter and Tab, and Tab with no current cell, keep the grid's own
        ' handling.
        Return MyBase.ProcessDataGridViewKey(e)
    End Function
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Shift+Space is always consumed. In a text cell where editing starts it appends a space
        ' with the caret at the end.
        If keyData = (Keys.Space Or Keys.Shift) Then
            ' BeginEdit(False) starts editing without selecting the existing text, so the space is
            ' appended instead of replacing it.
            If Me.CurrentCell IsNot Nothing AndAlso Me.CurrentCell.EditType = GetType(DataGridViewTextBoxEditingControl) AndAlso Me.BeginEdit(False) Then
                With TryCast(Me.EditingControl, TextBox)
                    .Text = .Text & " "
                    .Select(.TextLength, .TextLength)
                End With
            End If
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Enter Then
            ' Mirrors the Enter mapping in ProcessDataGridViewKey; Tab and every other key go to
            ' the base handling.
            OnKeyDown(New KeyEventArgs(Keys.F12)) : Return True
        ElseIf keyData = Keys.Tab Then
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function
    ''' <summary>
    ''' Editing TextBox last shown by the grid; OnKeyPressCell reads and rewrites its text and
    ''' caret.
    ''' </summary>
    Private att_CellTextBox As TextBox
    ''' <summary>
    ''' The grid reuses its editing TextBox across edits, so the handler is detached before it is
    ''' attached again; otherwise one key press would be filtered several times. Tag carries the
    ''' name of the column being edited.
    ''' </summary>
    Protected Overrides Sub OnEditingControlShowing(ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        MyBase.OnEditingControlShowing(e)
        If TypeOf e.Control Is TextBox Then
            att_CellTextBox = TryCast(e.Control, TextBox)
            att_CellTextBox.Tag = Me.Columns(Me.CurrentCell.ColumnIndex).Name
            If att_CellTextBox.IsHandleCreated Then
                RemoveHandler att_CellTextBox.KeyPress, AddressOf OnKeyPressCell
            End If
            AddHandler att_CellTextBox.KeyPress, AddressOf OnKeyPressCell
        End If
    End Sub
    ''' <summary>
    ''' Filters typed characters for the current column. In a Double column, '.' or '0' on empty
    ''' text produces "0." with the caret at the end. A second '.' is refused once a '.' is present.
    ''' A '0' typed at position 0 of non-empty text is refused. Text "0" followed by '.' becomes
    ''' "0.".
    ''' </summary>
    Public Sub OnKeyPressCell(sender As Object, e As KeyPressEventArgs)
        If att_IsNumberDoubleIndex.Length > 0 Then
            For Each IsNumberIndex As Integer In att_IsNumberDoubleIndex
                If IsNumberIndex = Me.CurrentCell.ColumnIndex Then
                    If Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(Keys.Back) Or e.KeyChar = "." Or e.KeyChar = "-" Then
                        e.Handled = False
                        If e.KeyChar = "." Or e.KeyChar = "0" Then
                            ' When the whole text is selected, typing '.' or '0' clears it first,
                            ' so the result starts again from "0.".
                            If att_CellTextBox.SelectionLength = att_CellTextBox.TextLength Then
                                att_CellTextBox.Text = ""
                            End If
                            If att_CellTextBox.TextLength = 0 Then
                                att_CellTextBox.Text = "0." : att_CellTextBox.Select(att_CellTextBox.TextLength, 0)
                                If e.KeyChar = "0" Then e.Handled = True
                            Else
                                If att_CellTextBox.SelectionStart = 0 Then
                                    If e.KeyChar = "0" Then e.Handled = True
                                End If
                                If att_CellTextBox.Text = "0" Then
                                    att_CellTextBox.Text = "0." : att_CellTextBox.Select(att_CellTextBox.TextLength, 0) : e.Handled = True
                                End If
                            End If
                            If e.KeyChar = "." Then
                                ' The check runs after "0." may already have been written, so the
                                ' '.' key itself is dropped in that case and the text does not
                                ' become "0..".
                                If att_CellTextBox.Text.IndexOf(".") <> -1 Then e.Handled = True
                            End If
                        ElseIf e.KeyChar = "-" Then
                            ' '-' toggles a leading minus and is never inserted itself. "12"
                            ' becomes "-12", "-12" becomes "12", and empty text stays empty. The
                            ' caret is moved to the end afterwards.
                            If att_CellTextBox.Text.IndexOf("-") <> -1 Or att_CellTextBox.TextLength = 0 Then
                                e.Handled = True
                                att_CellTextBox.Text = att_CellTextBox.Text.Replace("-", "")
                                att_CellTextBox.Select(att_CellTextBox.TextLength, att_CellTextBox.TextLength)
                            Else
                                e.Handled = True
                                att_CellTextBox.Text = "-" & att_CellTextBox.Text
                                att_CellTextBox.Select(att_CellTextBox.TextLength, att_CellTextBox.TextLength)
                            End If
                        End If
                    Else : e.Handled = True
                    End If
                    ' Only the first matching index is used; any other key in a Double column is
                    ' refused.
                    Exit For
                End If
            Next
        End If
        ' Runs after the Double check, so if a column is listed in both arrays, this check sets
        ' the final value of e.Handled.
        If att_IsNumberIntegerIndex.Length > 0 Then
            For Each IsNumberIndex As Integer In att_IsNumberIntegerIndex
                If IsNumberIndex = Me.CurrentCell.ColumnIndex Then
                    If Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(Keys.Back) Then
                        e.Handled = False
                    Else : e.Handled = True
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The F12 events produced from Enter also pass through here to the base, which raises KeyDown
    ''' to the grid's subscribers. Each cleared cell goes through OnCellValueChanged, so rows left
    ''' blank are then removed.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Delete Then
            If att_AllowUserToDeleteCells Then
                Me.SelectedCells.Cast(Of DataGridViewCell).ToList.ForEach(Sub(c) c.Value = Nothing)
            End If
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnRowPostPaint(e As DataGridViewRowPostPaintEventArgs)
        If att_IsRowNumber Then
            Using B As New SolidBrush(Color.Black)
                ' The number is RowIndex + 1, drawn 12 px in and centred on the measured text
                ' height. Mono hands shared rows a style without a font: the grid's font is used then.
                Dim P As New PointF(e.RowBounds.Location.X + 12, e.RowBounds.Location.Y + (e.RowBounds.Height - e.Graphics.MeasureString((e.RowIndex + 1), If(e.InheritedRowStyle.Font, DefaultCellStyle.Font)).Height) / 2)
                e.Graphics.DrawString((e.RowIndex + 1), If(e.InheritedRowStyle.Font, DefaultCellStyle.Font), B, P)
            End Using
        End If
        ' Draws an icon, loaded from a file under the application's startup path and disposed
        ' after use, in the row header of the row holding the current cell.
        Using BCurrent As New SolidBrush(Color.Black)
            If Me.RowHeadersVisible Then
                If Not IsNothing(Me.CurrentCell) Then
                    If Me.CurrentCell.RowIndex = e.RowIndex Then
                        Dim P As New PointF(e.RowBounds.Location.X, e.RowBounds.Location.Y + 1)
                        Using I As New System.Drawing.Icon(Application.StartupPath & "\File\IMG\MN.ico")
                            ' A 16 px icon in a 23 px row at Y = 0 gets CInt(3.5), which rounds to
                            ' even, giving 4.
                            e.Graphics.DrawIcon(I, e.RowBounds.Location.X, CInt(e.RowBounds.Location.Y + (e.RowBounds.Height - 16) / 2))
                        End Using
                    End If
                End If
            End If
        End Using
        ' Runs on every row paint, so the floating button follows the current cell as it moves or
        ' scrolls.
        ResetButton()
        ' Column setup is redone on each paint of row 0, and the grid paints only displayed rows,
        ' so changed index arrays take effect the next time row 0 is drawn on screen.
        If e.RowIndex = 0 Then
            If att_IsRowNumber Then
                ' Header height is fixed, the top-left header gets a centred caption, and the row
                ' header width is fitted to the displayed headers so the drawn numbers fit.
                Me.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                Me.TopLeftHeaderCell.Value = "Nº"
                Me.TopLeftHeaderCell.Style = New DataGridViewCellStyle() With {.Alignment = DataGridViewContentAlignment.MiddleCenter}
                Me.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders)
            End If
            If Me.att_IsNumberDoubleIndex.Length > 0 Then
                ' Only indexes below ColumnCount are matched, and position V selects the format.
                ' With IsNumberDoubleIndex {2, 5} and formats {"N2", "N0"}, column 5 becomes
                ' right-aligned, typed Double and formatted "N0".
                For C As Integer = 0 To Me.ColumnCount - 1
                    For V As Integer = 0 To att_IsNumberDoubleIndex.Length - 1
                        If C = att_IsNumberDoubleIndex(V) Then
                            With Me.Columns(att_IsNumberDoubleIndex(V))
                                .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .ValueType = GetType(Double)
                                .DefaultCellStyle.Format = att_IsNumberDoubleFormatIndex(V)
                            End With
                            Exit For
                        End If
                    Next
                Next

            End If
            If Me.att_IsNumberIntegerIndex.Length > 0 Then
                For C As Integer = 0 To Me.ColumnCount - 1
                    For V As Integer = 0 To att_IsNumberIntegerIndex.Length - 1
                        If C = att_IsNumberIntegerIndex(V) Then
                            With Me.Columns(att_IsNumberIntegerIndex(V))
                                .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .ValueType = GetType(Integer)
                                .DefaultCellStyle.Format = att_IsNumberIntegerFormatIndex(V)
                            End With
                            Exit For
                        End If
                    Next
                Next

            End If
        End If
        MyBase.OnRowPostPaint(e)
    End Sub
    ''' <summary>
    ''' The floating button is public and declared WithEvents so that other code can handle its
    ''' events; ResetButton puts the current column's name in its Tag.
    ''' </summary>
    Public WithEvents att_Button As CustomButton
    Protected Overrides Sub OnCellPainting(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        ' Not binds looser than the comparison, so this block runs only for column header cells
        ' (row -1, real column). The in-cell button is hidden on a header paint when the current
        ' cell is out of view; ResetButton shows it again during row painting. (Hiding it on every
        ' paint makes X11 repaint the grid beneath it, and so on without end.)
        If Not e.ColumnIndex = -1 And e.RowIndex = -1 Then
            If IsNothing(CurrentCell) OrElse GetCellDisplayRectangle(CurrentCell.ColumnIndex, CurrentCell.RowIndex, False).IsEmpty Then att_Button.Visible = False
            ' Each column with an empty name gets a check box centred in its header cell.
            If Me.Columns(e.ColumnIndex).Name = "" Then
                ResetCheckBox(e.ColumnIndex, e.RowIndex)
            End If
            ' Once no unnamed column is left, every check box child control is removed from the
            ' grid.
            If Me.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Name = "").Count = 0 Then
                Me.Controls.Cast(Of Control)().Where(Function(c) TypeOf (c) Is CheckBox).ToList().ForEach(Sub(c) Me.Controls.Remove(c))
            End If
            ' The control name is the column index, converted by late binding. A header scrolled
            ' out of view gives an empty rectangle at X = 0, so its box is hidden.
            Me.Controls.Cast(Of Control)().Where(Function(c) TypeOf (c) Is CheckBox).ToList().ForEach(Sub(c) If Me.GetCellDisplayRectangle(c.Name, e.RowIndex, False).Location.X = 0 Then c.Visible = False)
        End If
        MyBase.OnCellPainting(e)
    End Sub
    Protected Overrides Sub OnCellMouseClick(e As DataGridViewCellMouseEventArgs)
        ' A click on a column header commits any pending edit before the base class handles the
        ' click.
        If e.RowIndex = -1 And e.ColumnIndex <> -1 Then EndEdit()
        MyBase.OnCellMouseClick(e)
    End Sub



    ''' <summary>
    ''' Builds a 16×16 flat, transparent button with a hand cursor, no tab stop and no focus
    ''' rectangle. It is added hidden to the grid's Controls, and ResetButton later shows and places
    ''' it.
    ''' </summary>
    Public Sub InitialButton()
        att_Button = New CustomButton
        att_Button.TabStop = False
        att_Button.DisplayFocusCues = False
        att_Button.Size = New Size(16, 16)
        att_Button.FlatStyle = FlatStyle.Flat
        att_Button.FlatAppearance.BorderSize = 0
        att_Button.FlatAppearance.BorderColor = SystemColors.Highlight
        att_Button.BackColor = Color.Transparent
        att_Button.FlatAppearance.MouseDownBackColor = Color.Transparent
        att_Button.FlatAppearance.MouseOverBackColor = Color.Transparent
        att_Button.FlatAppearance.CheckedBackColor = Color.Transparent
        att_Button.Cursor = Cursors.Hand
        att_Button.Parent = Me
        att_Button.Visible = False
        Me.Controls.Add(att_Button)
    End Sub
    ''' <summary>
    ''' Button whose ShowFocusCues returns DisplayFocusCues, so setting that property to False
    ''' suppresses the dotted focus rectangle.
    ''' </summary>
    Public Class CustomButton : Inherits System.Windows.Forms.Button

        Private FocusCues As Boolean

        Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
            Get
                Return FocusCues
            End Get
        End Property

        Public Property DisplayFocusCues() As Boolean
            Get
                Return FocusCues
            End Get
            Set(ByVal value As Boolean)
                FocusCues = value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Array.Find returns 0 when nothing matches, so FindIndex tells column 0 apart from an absent
    ''' column. With ShowButtonIndex {0, 3}: current column 3 gives Find 3 and index 1, and the
    ''' button is shown; current column 2 gives Find 0 and index -1, and it is hidden.
    ''' </summary>
    Public Sub ResetButton()
        If att_ShowButtonIndex.Length > 0 And ShowButton Then
            If Me.CurrentCell IsNot Nothing Then
                Dim CurrentColumnIndex As Integer = Array.Find(att_ShowButtonIndex, Function(x) x = Me.CurrentCell.ColumnIndex)
                Dim i As Integer = Array.FindIndex(att_ShowButtonIndex, Function(x) x = Me.CurrentCell.ColumnIndex)
                If i <> -1 Then
                    If CurrentColumnIndex = Me.CurrentCell.ColumnIndex Then
                        att_Button.Image = att_Image
                        att_Button.Tag = Me.Columns(Me.CurrentCell.ColumnIndex).Name
                        With Me.GetCellDisplayRectangle(Me.CurrentCell.ColumnIndex, Me.CurrentCell.RowIndex, False)
                            ' The button sits 2 px in from the cell's right edge, centred
                            ' vertically and raised 2 px. With a cell at X 100, width 80, Y 46 and
                            ' height 23, it goes to (162, 47.5), and 47.5 rounds to 48.
                            Me.att_Button.Location = New Point(.X + .Width - att_Button.Width - 2, (.Y + (.Height - att_Button.Height) / 2) - 2)
                        End With
                        att_Button.Visible = True
                    Else
                        att_Button.Visible = False
                    End If
                Else
                    att_Button.Visible = False
                End If
            Else
                att_Button.Visible = False
            End If
        Else
            att_Button.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Finds the column's check box by its name, the column index as text. The first time, it
    ''' creates a 14×16 transparent box with the click handler attached. In both cases the box is
    ''' centred on the header cell and made visible.
    ''' </summary>
    Public Sub ResetCheckBox(ColIndex As Integer, RowIndex As Integer)
        Dim CheckBox As CheckBox = Nothing
        If IsNothing(TryCast(Me.Controls("" & ColIndex & ""), CheckBox)) Then
            CheckBox = New CheckBox With {.Name = ColIndex, .Size = New Size(14, 16), .BackColor = Color.Transparent}
            AddHandler CheckBox.MouseClick, AddressOf CheckBoxMouseClick
            Me.Controls.Add(CheckBox)
        Else
            CheckBox = TryCast(Me.Controls("" & ColIndex & ""), CheckBox)
        End If
        CheckBox.Visible = True
        With Me.GetCellDisplayRectangle(ColIndex, RowIndex, False)
            CheckBox.Location = New Point(.Location.X + (.Width - CheckBox.Width) / 2, .Location.Y + (.Height - CheckBox.Height) / 2)
        End With
    End Sub
    ''' <summary>
    ''' Copies the header box's state into every row's cell of its column, using the sender's name
    ''' as the column index. EndEdit runs first so that a pending edit is not left open. Each
    ''' assignment goes through OnCellValueChanged and so runs RemoveRowNothing.
    ''' </summary>
    Public Sub CheckBoxMouseClick(sender As Object, e As MouseEventArgs)
        EndEdit()
        Me.Rows.Cast(Of DataGridViewRow).ToList.ForEach(Sub(r) r.Cells(CInt(sender.Name)).Value = sender.Checked)
    End Sub
End Class
