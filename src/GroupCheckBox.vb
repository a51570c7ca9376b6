' Shows the rows of a DataTable as check boxes in a flow panel and keeps a second table of the
' ticked items. LoadingAll disposes the old boxes and calls Add once for each distinct value in
' column ValueIndex of _list. Add builds a box named by that value and captioned with the
' DisplayIndex text. Ticking or unticking a box adds or removes its value/text row in _listChecked
' and then raises ItemCheckChange. Replacing either table rebuilds the panel, while FontSize,
' HeightItem, ColumnCount and ForeColorItem only affect boxes built afterwards.
Imports System.ComponentModel
Public Class GroupCheckBox
    ''' <summary>
    ''' Starts with no columns, so ValueIndex and DisplayIndex must point at real columns before
    ''' anything is added.
    ''' </summary>
    Friend _list As New DataTable
    Friend _FontSize As Integer = 10
    Friend _HeightItem As Integer = 20
    Friend _ColumnCount As Integer = 0
    Friend _ForeColorItem As Color = SystemColors.ControlText
    Friend _BackColorItem As Color = Color.Transparent
    Friend _FocusColorItem As Color = SystemColors.ActiveCaption
    ''' <summary>
    ''' The constructor gives this table the columns value and text, and CheckBox_CheckedChanged and
    ''' RemoveCheck look them up by those names.
    ''' </summary>
    Friend _listChecked As New DataTable
    Friend _ValueIndex As Integer = 0
    Friend _DisplayIndex As Integer = 0

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _listChecked.Columns.Add("value", GetType(String))
        _listChecked.Columns.Add("text", GetType(String))
        ' With the empty starting list this only clears the panel.
        LoadingAll()
    End Sub
    ''' <summary>
    ''' Column position read as the item's value, which becomes the box Name and the grouping key;
    ''' changing it does not rebuild the panel.
    ''' </summary>
    Public Property ValueIndex() As Integer
        Get
            Return _ValueIndex
        End Get
        Set(ByVal value As Integer)
            _ValueIndex = value
        End Set
    End Property
    Public Property DisplayIndex() As Integer
        Get
            Return _DisplayIndex
        End Get
        Set(ByVal value As Integer)
            _DisplayIndex = value
        End Set
    End Property
    Public Property FocusColor() As Color
        Get
            Return _FocusColorItem
        End Get
        Set(ByVal value As Color)
            _FocusColorItem = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other size settings, this reads and writes the panel height directly.
    ''' </summary>
    Public Property HeightSize() As Integer
        Get
            Return FlowLayoutPanel1.Height
        End Get
        Set(ByVal value As Integer)
            FlowLayoutPanel1.Height = value
        End Set
    End Property
    Public Property list() As DataTable
        Get
            Return _list
        End Get
        Set(ByVal value As DataTable)
            ' The panel is rebuilt at once, so ValueIndex and DisplayIndex must already fit the
            ' new table's columns.
            _list = value
            LoadingAll()
        End Set
    End Property
    Public Property listChecked() As DataTable
        Get
            Return _listChecked
        End Get
        Set(ByVal value As DataTable)
            ' A replacement needs columns named value and text. The rebuilt boxes start unticked.
            _listChecked = value
            LoadingAll()
        End Set
    End Property

    Property FontSize As Integer
        Get
            Return _FontSize
        End Get
        Set(ByVal value As Integer)
            _FontSize = value
        End Set
    End Property
    Property HeightItem As Integer
        Get
            Return _HeightItem
        End Get
        Set(ByVal value As Integer)
            _HeightItem = value
        End Set
    End Property
    Property ColumnCount As Integer
        Get
            Return _ColumnCount
        End Get
        Set(ByVal value As Integer)
            _ColumnCount = value
        End Set
    End Property
    Property ForeColorItem As Color
        Get
            Return _ForeColorItem
        End Get
        Set(ByVal value As Color)
            _ForeColorItem = value
        End Set
    End Property
    Public Sub LoadingAll()
        ' The old boxes and their fonts are released before the panel is rebuilt.
        For Each ctl As Control In FlowLayoutPanel1.Controls.Cast(Of Control)().ToList()
            Dim f As Font = ctl.Font
            ctl.Dispose() : f.Dispose()
        Next ctl
        FlowLayoutPanel1.Controls.Clear()
        ' Grouping keeps only the first row of each value. For example, rows (1,A), (1,B) and
        ' (2,C) give two boxes: 1 captioned A and 2 captioned C.
        _list.Rows.Cast(Of DataRow)().GroupBy(Function(r) r(ValueIndex).ToString()).ToList().ForEach(Sub(grp)
                                                                                                         Add(grp(0)(ValueIndex).ToString(), grp(0)(DisplayIndex).ToString())
                                                                                                     End Sub)
    End Sub
    ''' <summary>
    ''' Width is the longest caption length times the font size. A 6-character caption at size 10
    ''' gives 60, and an empty list gives 0.
    ''' </summary>
    Private Function MaxWidth() As Integer
        Dim _Width As Integer = 0
        _list.Rows.Cast(Of DataRow)().ToList().ForEach(Sub(r)
                                                           If r(DisplayIndex).Length > _Width Then
                                                               _Width = r(DisplayIndex).Length
                                                           End If
                                                       End Sub)
        Return _Width * _FontSize
    End Function
    ''' <summary>
    ''' A tick adds a (Name, Text) row even if one already exists. An untick removes only the first
    ''' row matching both.
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs)
        Dim CheckBox As CheckBox = DirectCast(sender, CheckBox)
        If CheckBox.Checked = True Then
            _listChecked.Rows.Add(CheckBox.Name, CheckBox.Text)
        Else
            Dim data = _listChecked.Rows.Cast(Of DataRow)().Where(Function(r) r("value").ToString() = CheckBox.Name And r("text").ToString() = CheckBox.Text).ToList()
            ' RemoveCheck takes the row out before it unticks the box.
            If data.Count > 0 Then _listChecked.Rows.Remove(data(0))
        End If
        ' Raised after _listChecked is updated, so handlers see the new state.
        RaiseEvent ItemCheckChange(sender, e)
    End Sub
    Private Sub CheckBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CheckBox As CheckBox = DirectCast(sender, CheckBox)
        CheckBox.BackColor = _FocusColorItem
    End Sub
    Private Sub CheckBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CheckBox As CheckBox = DirectCast(sender, CheckBox)
        CheckBox.BackColor = _BackColorItem
    End Sub
    Public Sub Add(value As String, display As String)
        Dim r As DataRow = _list.NewRow()
        r(ValueIndex) = value
        r(DisplayIndex) = display
        ' LoadingAll passes values already in the list, so only a new value adds its row.
        If Not _list.Rows.Cast(Of DataRow)().Any(Function(x) x(ValueIndex).ToString() = value) Then _list.Rows.Add(r)
        Dim new_check As New CheckBox
        new_check.Name = value
        new_check.Text = display
        ' MaxWidth is recomputed on each call, so earlier boxes keep the width from their own
        ' call. With columns, a 400-wide panel and 3 columns give 400 / 3 - 10 = 123.33, stored as
        ' 123.
        If _ColumnCount = 0 Then
            new_check.Size = New Size(MaxWidth() + 20, _HeightItem)
        Else
            new_check.Size = New Size((FlowLayoutPanel1.Width / _ColumnCount) - 10, _HeightItem)
        End If
        new_check.ForeColor = _ForeColorItem
        new_check.BackColor = _BackColorItem
        ' Each box owns its own Font, which LoadingAll disposes with it.
        new_check.Font = New Font("Segoe UI", _FontSize)
        AddHandler new_check.CheckedChanged, AddressOf CheckBox_CheckedChanged
        AddHandler new_check.Enter, AddressOf CheckBox_Enter
        AddHandler new_check.Leave, AddressOf CheckBox_Leave

        FlowLayoutPanel1.Controls.Add(new_check)
    End Sub
    ''' <summary>
    ''' Setting Checked fires CheckBox_CheckedChanged, which records the row. A box that is already
    ''' ticked raises no event and adds no row.
    ''' </summary>
    Public Sub AddChecked(value As String, display As String)
        For Each ctl As CheckBox In Me.FlowLayoutPanel1.Controls
            If ctl.Name = value And ctl.Text = display Then
                ctl.Checked = True
            End If
        Next ctl
    End Sub

    ''' <summary>
    ''' Matches by value only. Unticking every box with that Name still raises ItemCheckChange for
    ''' each one.
    ''' </summary>
    Public Sub RemoveCheck(value As String)
        Dim data = _listChecked.Rows.Cast(Of DataRow)().Where(Function(r) r("value").ToString() = value).ToList()
        If data.Count > 0 Then _listChecked.Rows.Remove(data(0))
        For Each ctl As CheckBox In Me.FlowLayoutPanel1.Controls
            If ctl.Name = value Then
                ctl.Checked = False
            End If
        Next ctl
    End Sub
    ''' <summary>
    ''' Only the first row whose value column matches is removed. The panel is rebuilt even when
    ''' nothing matched.
    ''' </summary>
    Public Sub RemoveList(value As String)
        Dim data = _list.Rows.Cast(Of DataRow)().Where(Function(r) r("value").ToString() = value).ToList()
        If data.Count > 0 Then _list.Rows.Remove(data(0))
        LoadingAll()
    End Sub
    Public Event ItemCheckChange(ByVal sender As Object, ByVal e As System.EventArgs)
End Class
