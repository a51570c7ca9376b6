' Provides a month-and-year picker: a header with previous and next year buttons and a clickable
' year label, above a MonthsPanel grid of twelve month cells. SelectedDate holds the state.
' SelectedMonth and SelectedYear rebuild it, and each assignment goes through
' OnSelectedMonthChanged, which syncs the hidden year combo box and raises SelectedMonthChanged.
' The year buttons and the combo change the year by moving the combo's SelectedIndex, and its
' handler writes SelectedYear. Drawing is handed to the Renderer, while this control works out the
' header rectangles and tracks the hover flags it passes along.
Imports System.ComponentModel

Namespace Controls
Public Class MonthPicker
    Public Event SelectedMonthChanged As EventHandler

    ''' <summary>
    ''' Hover flags set by the mouse handlers below and read by headerPanel_Paint, which passes them
    ''' to the renderer.
    ''' </summary>
    Private mouseOverPreviousYearButton As Boolean
    Private mouseOverNextYearButton As Boolean
    Private mouseOverYearLabel As Boolean

    Public Sub New()
        InitializeComponent()

        ' The fields are assigned directly because the setters clamp against each other: with
        ' _MaximumYear still 0, the MinimumYear setter would clamp the minimum down to 0. Each
        ' setter would also refill the combo.
        Me._MinimumYear = DateTime.Now.Year - 50
        Me._MaximumYear = DateTime.Now.Year

        ' The panel must exist before Columns is set, because Columns forwards to it.
        Me._MonthsPanel = New MonthsPanel(Me)
        Me.MonthsPanel.BackColor = Color.Transparent
        Me.MonthsPanel.Dock = DockStyle.Fill
        Me.containerPanel.Controls.Add(Me.MonthsPanel)
        Me.Columns = 4
        Me.MonthDisplay = MonthDisplays.Abbreviated
        Me.Culture = Threading.Thread.CurrentThread.CurrentCulture
        ' When the combo is filled here, SelectedYear is still year 1 from the default date, so no
        ' item gets selected. Setting SelectedDate next selects the current year through
        ' OnSelectedMonthChanged.
        Me.FillYearComboBox()
        Me.SelectedDate = DateTime.Now
    End Sub

    Public Enum MonthDisplays
        Fullname
        Abbreviated
    End Enum

    Public Property Renderer() As MonthPickerRenderer
        Get
            ' A default renderer is created through the setter, so SetMonthPicker links it to this
            ' control. Assigning Nothing makes the next read create a fresh default.
            If Me._Renderer Is Nothing Then
                Me.Renderer = New DefaultRenderer()
            End If

            Return Me._Renderer
        End Get
        Set(value As MonthPickerRenderer)
            Me._Renderer = value

            If Me._Renderer IsNot Nothing Then
                Me._Renderer.SetMonthPicker(Me)
            End If

            Me.Invalidate()
        End Set
    End Property

    Private _Renderer As MonthPickerRenderer

    <Browsable(False)> _
    Public ReadOnly Property MonthsPanel() As MonthsPanel
        Get
            Return Me._MonthsPanel
        End Get
    End Property

    Private _MonthsPanel As MonthsPanel

    Public Property SelectedDate() As DateTime
        Get
            Return Me._SelectedDate
        End Get
        Set(value As DateTime)
            ' The event is raised and the control repainted even when the value is unchanged.
            Me._SelectedDate = value

            Me.OnSelectedMonthChanged(EventArgs.Empty)
            Me.Invalidate()
        End Set
    End Property

    Private _SelectedDate As DateTime

    Public Property SelectedMonth() As Integer
        Get
            Return Me.SelectedDate.Month
        End Get
        Set(value As Integer)
            ' The day is reset to 1 and the time to midnight, and the year is kept. For example,
            ' day 15 at 10:30 with month 7 assigned becomes day 1 of month 7 at 00:00.
            If value > 0 AndAlso value < 13 Then
                Me.SelectedDate = New DateTime(Me.SelectedYear, value, 1)
            Else
                Throw New ArgumentOutOfRangeException("SelectedMonth", "The selected month must be between 1 (January) and 12 (December).")
            End If
        End Set
    End Property

    Public Property SelectedYear() As Integer
        Get
            Return Me.SelectedDate.Year
        End Get
        Set(value As Integer)
            ' The upper bound is exclusive, so the highest year accepted is DateTime.MaxValue.Year
            ' - 1, as the message states. Month is kept, but day and time reset as for
            ' SelectedMonth.
            If value >= DateTime.MinValue.Year AndAlso value < DateTime.MaxValue.Year Then
                Me.SelectedDate = New DateTime(value, Me.SelectedMonth, 1)
            Else
                Throw New ArgumentOutOfRangeException("SelectedYear", String.Format("The selected year must be between {0} and {1}.", DateTime.MinValue.Year, DateTime.MaxValue.Year - 1))
            End If
        End Set
    End Property

    Public ReadOnly Property SelectedMonthName() As String
        Get
            ' SelectedMonth is 1-based and MonthNames is 0-based, so month 3 reads index 2. This
            ' always gives the full name, whatever MonthDisplay is.
            Return Me.Culture.DateTimeFormat.MonthNames(Me.SelectedMonth - 1)
        End Get
    End Property

    Public Property MonthDisplay() As MonthDisplays
        Get
            Return Me._MonthDisplay
        End Get
        Set(value As MonthDisplays)
            Me._MonthDisplay = value

            Me.Invalidate()
        End Set
    End Property

    Private _MonthDisplay As MonthDisplays
    Public Property Columns() As Integer
        Get
            ' The column count lives only on MonthsPanel, whose setter throws outside 1 to 12.
            Return Me.MonthsPanel.Columns
        End Get
        Set(value As Integer)
            Me.MonthsPanel.Columns = value
        End Set
    End Property

    Public Property MinimumYear() As Integer
        Get
            Return Me._MinimumYear
        End Get
        Set(value As Integer)
            ' A value below DateTime.MinValue.Year is raised to it, and one above MaximumYear is
            ' lowered to it. For example, with MaximumYear 100, assigning 150 stores 100. If
            ' SelectedYear falls outside the new range, the refilled combo has no selection and
            ' SelectedDate is left as it is.
            Me._MinimumYear = Math.Max(DateTime.MinValue.Year, value)

            If Me._MinimumYear > Me._MaximumYear Then
                Me._MinimumYear = Me._MaximumYear
            End If

            Me.FillYearComboBox()
        End Set
    End Property

    Private _MinimumYear As Integer
    Public Property MaximumYear() As Integer
        Get
            Return Me._MaximumYear
        End Get
        Set(value As Integer)
            ' Mirrors MinimumYear: the value is capped at DateTime.MaxValue.Year - 1 and never
            ' left below MinimumYear.
            Me._MaximumYear = Math.Min(DateTime.MaxValue.Year - 1, value)

            If Me._MaximumYear < Me._MinimumYear Then
                Me._MaximumYear = Me._MinimumYear
            End If

            Me.FillYearComboBox()
        End Set
    End Property

    Private _MaximumYear As Integer
    Public Property Culture() As Globalization.CultureInfo
        Get
            ' Falls back to the current thread's culture when never set or set to Nothing.
            If Me._Culture Is Nothing Then
                Me._Culture = Threading.Thread.CurrentThread.CurrentCulture
            End If

            Return Me._Culture
        End Get
        Set(value As Globalization.CultureInfo)
            Me._Culture = value

            Me.Invalidate()
        End Set
    End Property

    Private _Culture As Globalization.CultureInfo
    ''' <summary>
    ''' monthIndex is 0-based (0 to 11), as MonthsPanel passes it. MonthDisplay chooses between the
    ''' culture's full and abbreviated names.
    ''' </summary>
    Friend Function GetDisplayMonthName(monthIndex As Integer) As String
        If Me.MonthDisplay = MonthDisplays.Fullname Then
            Return Me.GetFullMonthName(monthIndex)
        End If

        Return Me.GetAbbreviatedMonthName(monthIndex)
    End Function

    Friend Function GetFullMonthName(monthIndex As Integer) As String
        Return Me.Culture.DateTimeFormat.MonthNames(monthIndex)
    End Function

    Friend Function GetAbbreviatedMonthName(monthIndex As Integer) As String
        Return Me.Culture.DateTimeFormat.AbbreviatedMonthNames(monthIndex)
    End Function

    Private Sub FillYearComboBox()
        yearComboBox.SuspendLayout()
        ' Clearing also drops the combo's selection; the selected year is selected again below.
        yearComboBox.Items.Clear()

        ' The range is inclusive. For example, minimum 10 and maximum 12 give three items, 10, 11
        ' and 12, so an item's index equals year minus MinimumYear.
        For year As Integer = Me.MinimumYear To Me.MaximumYear
            Me.yearComboBox.Items.Add(year)
        Next year
        yearComboBox.SelectedItem = SelectedYear

        yearComboBox.ResumeLayout()
    End Sub

    Private Sub yearComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles yearComboBox.SelectedIndexChanged
        ' A pick of another year sets SelectedDate, whose change handler writes the same year back
        ' to the combo. The index does not change, so the handlers do not loop. When the combo only
        ' follows SelectedDate (or loses its selection for a year not in the list), the date keeps
        ' its day and time.
        If yearComboBox.SelectedItem IsNot Nothing AndAlso CInt(yearComboBox.SelectedItem) <> SelectedYear Then SelectedYear = CInt(yearComboBox.SelectedItem)
        ' The combo is visible only while the user picks from it (see yearLabelPanel_Click). Any
        ' selection change hides it again and repaints the header to show the year text.
        yearComboBox.Visible = False
        headerPanel.Invalidate()
    End Sub

    Protected Overridable Sub OnSelectedMonthChanged(e As EventArgs)
        'if the user changes selected date in the calendar,
        'the year will be updated in the year combobox.
        yearComboBox.SelectedItem = SelectedDate.Year

        ' Raised on every SelectedDate assignment, after the combo has been updated.
        RaiseEvent SelectedMonthChanged(Me, e)
    End Sub

    Private Sub nextYearButton_Click(sender As Object, e As EventArgs) Handles nextYearPanel.Click
        ' Stepping the index raises SelectedIndexChanged, which sets SelectedYear, and stepping
        ' stops at the last item. With no selection (index -1), this jumps to index 0, which is
        ' MinimumYear.
        If yearComboBox.SelectedIndex < (yearComboBox.Items.Count - 1) Then
            yearComboBox.SelectedIndex += 1
        End If
    End Sub

    Private Sub previousYearButton_Click(sender As Object, e As EventArgs) Handles previousYearPanel.Click
        ' With no selection (index -1), this does nothing.
        If yearComboBox.SelectedIndex > 0 Then
            yearComboBox.SelectedIndex -= 1
        End If
    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        MyBase.OnPaintBackground(e)
        ' The clip rectangle is replaced by the whole client area, so the renderer always gets the
        ' full control bounds.
        e = New PaintEventArgs(e.Graphics, Me.ClientRectangle)
        Me.Renderer.OnPaintControlBackground(e)
        Me.Renderer.OnPaintControlBorder(e)
    End Sub

    Private Sub headerPanel_Paint(sender As Object, e As PaintEventArgs) Handles headerPanel.Paint
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim width As Integer
        Dim height As Integer

        Dim headerPanelRectangle As New Rectangle(0, 0, Me.headerPanel.Width - 1, Me.headerPanel.Height)

        Me.Renderer.OnPaintHeaderBackground(New PaintEventArgs(e.Graphics, headerPanelRectangle))
        Me.Renderer.OnPaintHeaderBorder(New PaintEventArgs(e.Graphics, headerPanelRectangle))

        width = Me.previousYearPanel.Width
        height = Me.previousYearPanel.Height

        ' The three header parts are laid out left to right and share the previous button's
        ' height. For example, widths 20, 60 and 20 put them at x 0, 20 and 80.
        Dim previousYearRectangle As New Rectangle(x, y, width, height)
        x += width

        width = Me.yearLabelPanel.Width

        Dim yearLabelRectangle As New Rectangle(x, y, width, height)
        x += width

        width = Me.nextYearPanel.Width

        Dim nextYearRectangle As New Rectangle(x, y, width, height)

        ' Drawing order is button backgrounds, arrows, label background, then label text, so later
        ' calls draw over earlier ones.
        Me.Renderer.OnPaintYearButtonBackground(New PaintEventArgs(e.Graphics, previousYearRectangle), Me.mouseOverPreviousYearButton)
        Me.Renderer.OnPaintYearButtonBackground(New PaintEventArgs(e.Graphics, nextYearRectangle), Me.mouseOverNextYearButton)

        Me.Renderer.OnPaintPreviousYearButtonArrow(New PaintEventArgs(e.Graphics, previousYearRectangle), Me.mouseOverPreviousYearButton)
        Me.Renderer.OnPaintNextYearButtonArrow(New PaintEventArgs(e.Graphics, nextYearRectangle), Me.mouseOverNextYearButton)
        Me.Renderer.OnPaintYearLabelBackground(New PaintEventArgs(e.Graphics, yearLabelRectangle), Me.mouseOverYearLabel)
        Me.Renderer.OnPaintYearLabelText(New PaintEventArgs(e.Graphics, yearLabelRectangle), SelectedYear.ToString(), Me.mouseOverYearLabel)
    End Sub

    Private Sub nextYearPanel_MouseMove(sender As Object, e As MouseEventArgs) Handles nextYearPanel.MouseMove, previousYearPanel.MouseMove
        ' Handles both year buttons: the sender decides which flag is set. The year label flag is
        ' left as it was.
        mouseOverNextYearButton = sender Is nextYearPanel
        mouseOverPreviousYearButton = sender Is previousYearPanel
        headerPanel.Invalidate()
    End Sub

    Private Sub yearLabelPanel_Click(sender As Object, e As EventArgs) Handles yearLabelPanel.Click
        yearComboBox.Visible = True
        ' The combo is shown and dropped down. Picking an item hides it again in
        ' yearComboBox_SelectedIndexChanged.
        yearComboBox.DroppedDown = True
    End Sub

    Private Sub headerPanel_MouseMove(sender As Object, e As MouseEventArgs) Handles headerPanel.MouseMove
        ' e.Location is in headerPanel coordinates while Bounds is in the parent's coordinates. A
        ' point inside none of the three parts leaves the flags unchanged.
        If previousYearPanel.Bounds.Contains(e.Location) Then
            mouseOverNextYearButton = False
            mouseOverPreviousYearButton = True
            mouseOverYearLabel = False
        ElseIf nextYearPanel.Bounds.Contains(e.Location) Then
            mouseOverNextYearButton = True
            mouseOverPreviousYearButton = False
            mouseOverYearLabel = False
        ElseIf yearLabelPanel.Bounds.Contains(e.Location) Then
            mouseOverNextYearButton = False
            mouseOverPreviousYearButton = False
            mouseOverYearLabel = True
        End If

        headerPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Leaving the header or either button clears all three hover flags.
    ''' </summary>
    Private Sub headerPanel_MouseLeave(sender As Object, e As EventArgs) Handles headerPanel.MouseLeave, nextYearPanel.MouseLeave, previousYearPanel.MouseLeave
        mouseOverNextYearButton = False
        mouseOverPreviousYearButton = False
        mouseOverYearLabel = False
        headerPanel.Invalidate()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        ' Repaints the whole control at the new size so the renderer redraws its background and
        ' border.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        Me.Invalidate()
    End Sub
End Class
End Namespace
