''' <summary>
''' A DataGridView column whose cells are edited with a DateTimePicker (GridHeader builds it for
''' ColumnType.DateTimePicker).
''' </summary>
Public Class CalendarColumn
    Inherits DataGridViewColumn

    ''' <summary>
    ''' The base column gets a CalendarCell as its template, so each cell the column creates is a
    ''' CalendarCell.
    ''' </summary>
    Public Sub New()
        MyBase.New(New CalendarCell())
    End Sub

    Public Overrides Property CellTemplate As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(value As DataGridViewCell)
            ' Nothing is still accepted. Any other cell type is refused, which keeps every cell of
            ' the column edited with the date picker.
            If value IsNot Nothing AndAlso Not TypeOf value Is CalendarCell Then Throw New InvalidCastException("Must be a CalendarCell")
            MyBase.CellTemplate = value
        End Set
    End Property
End Class

Public Class CalendarCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
        ' This display format matches the editing control's CustomFormat, so a cell looks the same
        ' when shown and when edited.
        Me.Style.Format = "dd-MMM-yyyy"
    End Sub

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        ' The grid creates its editing control from EditType, so this cast to
        ' CalendarEditingControl holds.
        Dim ctl As CalendarEditingControl = DataGridView.EditingControl
        ' A cell without a date value, such as an empty one, opens the picker on today's date.
        ctl.Value = If(IsDate(Me.Value), CDate(Me.Value), Now.Date)
    End Sub

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(CalendarEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType As Type
        Get
            Return GetType(Date)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue As Object
        Get
            ' New rows start with today's date, with no time part.
            Return Now.Date
        End Get
    End Property
End Class

Public Class CalendarEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' Changed backs EditingControlValueChanged. It is set on every value change and reset by the
    ''' grid through the setter.
    ''' </summary>
    Private Changed As Boolean

    Public Sub New()
        Me.Format = DateTimePickerFormat.Custom
        Me.CustomFormat = "dd-MMM-yyyy"
    End Sub

    Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' The formatted value is a string in the same dd-MMM-yyyy format as the cell.
            Return Me.Value.ToString("dd-MMM-yyyy")
        End Get
        Set(value As Object)
            ' Text that isn't a date leaves the picker's value unchanged.
            If IsDate(value) Then Me.Value = CDate(value)
        End Set
    End Property

    Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return EditingControlFormattedValue
    End Function

    Public Sub ApplyCellStyleToEditingControl(dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
    End Sub

    Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex

    Public Function EditingControlWantsInputKey(key As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Masking with KeyCode drops Shift, Ctrl and Alt, so Shift+Left still counts as Left.
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                ' Arrows, Home, End and the page keys stay with the picker, so they move within
                ' the date instead of moving the grid's current cell.
                Return True
            Case Else
                ' Any other key goes to the picker only when the grid doesn't want it.
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView

    Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return Changed
        End Get
        Set(value As Boolean)
            Changed = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    Protected Overrides Sub OnValueChanged(eventargs As EventArgs)
        Changed = True
        ' Marking the cell dirty tells the grid the cell has a pending edit, so the picked date
        ' gets committed. The check skips this while no grid hosts the control.
        If EditingControlDataGridView IsNot Nothing Then EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub
End Class
