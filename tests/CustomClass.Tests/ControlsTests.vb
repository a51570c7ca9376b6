Imports System.Reflection
Imports CustomClass.Controls

Public Class ControlsTests
    ''' <summary>
    ''' Exposes the protected cell-click and command-key handlers of CustomDataGridView so a test
    ''' can call them directly.
    ''' </summary>
    Private Class Grid : Inherits CustomDataGridView
        Sub ContentClick(c As Integer, r As Integer)
            OnCellContentClick(New DataGridViewCellEventArgs(c, r))
        End Sub
        Function Key(k As Keys) As Boolean
            Return ProcessCmdKey(New Message, k)
        End Function
    End Class

    ''' <summary>
    ''' Exposes the protected mouse-up of MonthsPanel as a left click at a point.
    ''' </summary>
    Private Class Months : Inherits MonthsPanel
        Sub New(mp As MonthPicker)
            MyBase.New(mp)
        End Sub
        Sub Up(x As Integer, y As Integer)
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
    End Class

    Private Shared Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>What a right click sends: the control's context menu opens with the control as its source.</summary>
    Private Shared Sub RightClick(c As Control)
        ' Reading c.Handle creates the window if the control has none yet, so the message has a
        ' target.
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {Message.Create(c.Handle, &H7B, c.Handle, New IntPtr(-1))})
    End Sub

    ''' <summary>
    ''' Shows the control on a 700 by 500 form and pumps once so handles, layout and editing
    ''' controls exist; the caller disposes the form.
    ''' </summary>
    Private Shared Function Shown(c As Control) As Form
        Dim f As New Form With {.Size = New Size(700, 500)}
        f.Controls.Add(c) : f.Show() : Pump(100)
        Return f
    End Function

    Public Sub New()
        UID = "ADMIN"
    End Sub

    <Fact>
    Public Sub GridKeyFilterTakesNumbersOnly()
        Dim g As New CustomDataGridView With {.AllowUserToAddRows = False, .IsNumberDoubleIndex = {0}, .IsNumberDoubleFormatIndex = {"N2"}, .IsNumberIntegerIndex = {1}, .IsNumberIntegerFormatIndex = {"N0"}}
        g.Columns.Add("D", "D") : g.Columns.Add("I", "I") : g.Rows.Add()
        Using f = Shown(g)
            ' Feeds keys one by one through OnKeyPressCell and inserts only those it leaves
            ' unhandled, as the editing box would; the text is cleared first so each call starts
            ' empty.
            Dim Type = Function(col As Integer, keys As String) As String
                           g.CurrentCell = g(col, 0) : g.BeginEdit(True)
                           Dim t As TextBox = g.EditingControl
                           t.Text = ""
                           For Each k In keys
                               Dim e As New KeyPressEventArgs(k)
                               g.OnKeyPressCell(t, e)
                               If Not e.Handled Then t.SelectedText = k
                           Next
                           Return t.Text
                       End Function
            ' A leading point gets a 0 before it and a second point is refused, so .5. gives 0.5.
            Assert.Equal("0.5", Type(0, ".5."))
            Assert.Equal("0.", Type(0, "0"))
            Assert.Equal("12.5", Type(0, "12.5a"))
            ' A minus is kept only as the first character: -7- gives -7 and 7-- gives 7.
            Assert.Equal("-7", Type(0, "-7-"))
            Assert.Equal("7", Type(0, "7--"))
            Assert.Equal("5", Type(0, "5"))
            Dim tb As TextBox = g.EditingControl, zero As New KeyPressEventArgs("0"c)
            ' With 5 in the box and the caret at the start, a 0 is refused.
            tb.Select(0, 0) : g.OnKeyPressCell(tb, zero)
            Assert.True(zero.Handled)
            ' The integer column drops letters, a minus that is not first, and points: 1a-.2 gives
            ' 12.
            Assert.Equal("12", Type(1, "1a-.2"))
        End Using
    End Sub

    <Fact>
    Public Sub GridDropsEmptyRowsAndHeaderBoxFollowsRows()
        Dim g As New Grid With {.AllowUserToAddRows = False}
        g.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = ""})
        g.Columns.Add("T", "T")
        ' The rows are: unticked with text, unticked with empty text, ticked with nothing, and
        ' unticked with nothing.
        For Each v As Object() In {New Object() {False, "a"}, New Object() {False, ""}, New Object() {True, Nothing}, New Object() {False, Nothing}}
            Dim r As New DataGridViewRow : r.CreateCells(g, v) : g.Rows.Add(r)
        Next
        g.RemoveRowNothing()
        ' The rows holding neither a tick nor non-empty text are dropped, leaving a and the ticked
        ' row.
        Assert.Equal({"a", Nothing}, g.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value).ToArray)

        Using f = Shown(g)
            Dim box As CheckBox = g.Controls("0")
            g.CurrentCell = g(1, 1)
            ' Ticking the header box and running its click handler ticks every row.
            box.Checked = True : g.CheckBoxMouseClick(box, Nothing)
            Assert.True(g.Rows.Cast(Of DataGridViewRow).All(Function(r) r.Cells(0).Value = True))
            ' Unticking one row clears the header box, and ticking it again sets the box, since
            ' all rows are ticked once more.
            g(0, 0).Value = False : g.ContentClick(0, 0)
            Assert.False(box.Checked)
            g(0, 0).Value = True : g.ContentClick(0, 0)
            Assert.True(box.Checked)
            ' Unticking the only data of a row drops the row.
            g(0, 1).Value = False
            ' Row 1 held only its tick, so unticking it leaves one row.
            Assert.Equal(1, g.RowCount)
            ' The new row is no row to tick.
            g.AllowUserToAddRows = True : g.ContentClick(0, 0)
            Assert.True(box.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub CalendarCellIsEditedWithThePicker()
        Dim g As New CustomDataGridView With {.AllowUserToAddRows = False}
        ' GridHeader takes parallel arrays with one entry per column; here they make a single date
        ' picker column.
        GridHeader(g, {"Date"}, {12}, {"Date"}, {ColumnType.DateTimePicker})
        g.Rows.Add(Today)
        Using f = Shown(g)
            g.CurrentCell = g(0, 0) : g.BeginEdit(True)
            CType(g.EditingControl, DateTimePicker).Value = New Date(2026, 3, 14)
            g.EndEdit()
            ' The picker value reaches the cell on EndEdit and is shown as dd-MMM-yyyy.
            Assert.Equal("14-Mar-2026", g(0, 0).FormattedValue)
        End Using
    End Sub

    <Fact>
    Public Sub GridShiftSpaceAppendsOnlyInAnEditableTextCell()
        Dim g As New Grid With {.AllowUserToAddRows = False}
        g.Columns.Add("A", "A") : g.Columns.Add(New DataGridViewTextBoxColumn With {.Name = "B", .ReadOnly = True})
        Using f = Shown(g)
            Assert.True(g.Key(Keys.Space Or Keys.Shift))
            g.Rows.Add("x", "y")
            g.CurrentCell = g(1, 0)
            Assert.True(g.Key(Keys.Space Or Keys.Shift))
            Assert.Equal("y", g(1, 0).Value)
            g.CurrentCell = g(0, 0)
            g.Key(Keys.Space Or Keys.Shift)
            ' In the editable column, editing starts and a space is appended to the text.
            Assert.Equal("x ", g.EditingControl.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ListFieldPickFillsValueAndNameAndClosesThePopup()
        Sql("DELETE FROM ame_mt_of WHERE var_modid = 'MT_CUS'")
        Sql("INSERT INTO ame_mt_of (var_modid, var_name, var_type) VALUES ('MT_CUS', 'Zone', 'PARENT LIST')")
        ' The list entry takes its int_ofid from the field just inserted, so the two stay linked
        ' after the delete above.
        Sql("INSERT INTO ame_mt_of_list (int_ofid, var_value, var_name) SELECT int_id, 'N', 'North' FROM ame_mt_of WHERE var_modid = 'MT_CUS'")
        Dim tab As New TabControl With {.Dock = DockStyle.Fill}, TP As New TabPage
        tab.TabPages.Add(TP) : LoadOptionField(TP, FIELD_FORM.MT_CUS)
        Using f = Shown(tab)
            ' The field panels sit in a FlowLayoutPanel named FP; in the first panel's TBL, column
            ' 1 holds the value, column 2 the pick button and column 4 the name.
            Dim TBL As TableLayoutPanel = TP.Controls("FP").Controls(0).Controls("TBL")
            CType(TBL.GetControlFromPosition(2, 0), Button).PerformClick()
            ' The pick button puts the popup on the tab page as a control named SHOW.
            Dim pop As SHOW = TP.Controls("SHOW")
            pop.DGV.CurrentCell = pop.DGV(0, 0)
            GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pop.DGV, {New DataGridViewCellEventArgs(0, 0)})
            Assert.Equal("N North", TBL.GetControlFromPosition(1, 0).Text & " " & TBL.GetControlFromPosition(4, 0).Text)
            Assert.True(pop.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub GroupCheckBoxMirrorsTicksInListChecked()
        Dim dt As New DataTable : dt.Columns.Add("value") : dt.Columns.Add("text")
        ' The repeated A row checks that duplicate values give one box.
        dt.Rows.Add("A", "Apple") : dt.Rows.Add("B", "Banana") : dt.Rows.Add("A", "Apple")
        ' DisplayIndex 1 takes each box's text from the text column; the box names come from the
        ' value column.
        Dim g As New GroupCheckBox With {.DisplayIndex = 1, .list = dt}
        Dim boxes = g.Controls(0).Controls.Cast(Of CheckBox).ToList
        Dim Ticked = Function() String.Join(",", g.listChecked.Rows.Cast(Of DataRow).Select(Function(r) r!value & "=" & r!text))
        Assert.Equal({"A", "B"}, boxes.Select(Function(b) b.Name).ToArray)
        boxes(1).Checked = True : g.AddChecked("A", "Apple")
        Assert.Equal("B=Banana,A=Apple", Ticked())
        g.RemoveCheck("B")
        Assert.False(boxes(1).Checked)
        boxes(0).Checked = False
        Assert.Equal("", Ticked())
        g.RemoveCheck("A")
        ' An added item joins the list and keeps its text when the boxes are built again.
        g.Add("C", "Cherry") : g.RemoveList("B")
        Assert.Equal({"Apple", "Cherry"}, g.Controls(0).Controls.Cast(Of CheckBox).Select(Function(b) b.Text).ToArray)
        ' The table first given to list still has three rows, so Add and RemoveList leave it
        ' unchanged.
        Assert.Equal(3, dt.Rows.Count)
    End Sub

    <Fact>
    Public Sub MonthUnderPointFollowsColumns()
        Dim mp As New MonthPicker
        Dim p As New Months(mp) With {.Size = New Size(280, 120)}
        p.Up(75, 45)
        Assert.Equal(6, mp.SelectedMonth)
        p.Columns = 3
        ' The hits fit equal cells filled row by row: with three columns of about 93 and four rows
        ' of 30, the point 100,65 is column 1 of row 2, index 7, month 8; the far corner is month
        ' 12, and a point outside changes nothing.
        p.Up(100, 65)
        Assert.Equal(8, mp.SelectedMonth)
        p.Up(279, 119)
        Assert.Equal(12, mp.SelectedMonth)
        p.Up(-1, 10)
        Assert.Equal(12, mp.SelectedMonth)
    End Sub

    <Fact>
    Public Sub MonthPickerYearBoundsClamp()
        Dim mp As New MonthPicker With {.MaximumYear = 2000}
        ' A minimum above the maximum is pulled down to it, and a maximum below the minimum is
        ' pulled up to it.
        mp.MinimumYear = 2010
        Assert.Equal(2000, mp.MinimumYear)
        mp.MaximumYear = 1990
        Assert.Equal(2000, mp.MaximumYear)
        ' Out-of-range bounds clamp to 1 and 9998, yet a selected year past the maximum throws
        ' instead of clamping.
        mp.MinimumYear = -5 : mp.MaximumYear = 20000
        Assert.Equal(1, mp.MinimumYear)
        Assert.Equal(9998, mp.MaximumYear)
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() mp.SelectedYear = 9999)
    End Sub

    <Fact>
    Public Sub MonthPickerKeepsTheDateAndStepsYears()
        Dim mp As New MonthPicker, n As Integer
        Assert.Equal(Today, mp.SelectedDate.Date)
        AddHandler mp.SelectedMonthChanged, Sub() n += 1
        ' Setting the date keeps its time part and raises SelectedMonthChanged once.
        mp.SelectedDate = New Date(2020, 5, 17, 10, 30, 0)
        Assert.Equal(New Date(2020, 5, 17, 10, 30, 0), mp.SelectedDate)
        Assert.Equal(1, n)
        mp.MinimumYear = 2000
        ' The year panels are found by name and clicked through OnClick; each click steps the year
        ' by one.
        Click(mp.Controls.Find("nextYearPanel", True)(0))
        Assert.Equal(2021, mp.SelectedYear)
        mp.MaximumYear = 2030
        Click(mp.Controls.Find("previousYearPanel", True)(0))
        Assert.Equal(2020, mp.SelectedYear)
        ' A year past the list is kept as given.
        mp.SelectedDate = New Date(2031, 2, 3)
        Assert.Equal(New Date(2031, 2, 3), mp.SelectedDate)
    End Sub

    <Fact>
    Public Sub CustomTreeAddsRemovesAndOpensOneBranch()
        Dim t As New ctrCustomTree
        ' The first argument names the parent, empty for a top item; the last is the value
        ' RemoveItem matches on.
        t.AddItem("", "GL", "General Ledger", "", "", "", "", False, "")
        t.AddItem("GL", "GL_JE", "Journal", "", "", "", "", True, "GL_JE")
        t.AddItem("", "OW", "Open Windows", "", "", "", "", False, "")
        t.AddItem("OW", "W1", "One", "", "", "", "", True, "1")
        Assert.Same(t.GetItem("GL"), t.GetItem("GL_JE").ParentItem)
        ' RemoveItem removes only when its second value matches the item's last AddItem value:
        ' without one, GL_JE stays; with 2, W1 stays; with 1, W1 goes along with its panel pnW1.
        t.RemoveItem("GL_JE")
        t.RemoveItem("W1", "2")
        Assert.NotNull(t.GetItem("GL_JE"))
        t.RemoveItem("W1", "1")
        Assert.Null(t.GetItem("W1"))
        Assert.DoesNotContain(t.PNList, Function(p) p.Name = "pnW1")
        t.AddItem("", "FEV", "Favorites", "", "", "", "", False, "")
        t.AddItem("FEV", "F1", "Journal", "", "", "", "", True, "GL_JE")
        t.RemoveFev()
        Assert.Null(t.GetItem("F1"))
        Assert.DoesNotContain(t.PNList, Function(p) p.Name = "pnF1")

        Dim clicked As New List(Of String)
        AddHandler t.Item_Clicked, Sub(s, e) clicked.Add(s.Name)
        ' Names of the visible panels; each item owns one panel named pn plus its name.
        Dim Open = Function() String.Join(",", t.PNList.Where(Function(p) p.Visible).Select(Function(p) p.Name))
        Using f = Shown(t)
            ' Clicking a closed top item opens its panel and its child adds its own; another top
            ' item closes the first branch and opens its own, and clicking that item again closes
            ' it.
            Click(t.GetItem("GL").L_NUM)
            Assert.Equal("pnGL", Open())
            Click(t.GetItem("GL_JE").L_NUM)
            Assert.Equal("pnGL,pnGL_JE", Open())
            Click(t.GetItem("OW").L_NUM)
            Assert.Equal("pnOW", Open())
            Click(t.GetItem("OW").L_NUM)
            Assert.Equal("", Open())
        End Using
        Assert.Equal({"GL", "GL_JE", "OW", "OW"}, clicked.ToArray)
    End Sub

    <Fact>
    Public Sub MyTreeKeepsFavoritesInTheDatabase()
        Sql("DELETE FROM ame_sys_menu_fev WHERE var_uid = 'ADMIN'")
        Dim cats As New DataTable : cats.Columns.Add("Name") : cats.Columns.Add("Text") : cats.Rows.Add("GL", "General Ledger")
        Dim t As New MyTree With {.Dock = DockStyle.Fill, .ITEM_HEIGHT = 40}
        ' The menu rows are renamed to the column names the tree reads, for the GL category only.
        t.LOAD_ITEM(cats, GetTable("ame_sys_menu", "var_cat AS Name, var_name AS FrmSysName, var_text AS FrmName, var_tag AS FrmTag, var_status AS Status", "int_sort", {"var_cat", "=", "GL"}))
        Dim Favorites = Function() String.Join(",", GetTable("ame_sys_menu_fev", "var_name, int_sort", "int_sort", {"var_uid", "=", "ADMIN"}).Rows.Cast(Of DataRow).Select(Function(r) r(0) & r(1)))
        Dim opened As String = ""
        AddHandler t.CLICK_ITEM_HOME, Sub(s, e) opened = s.Name
        Dim FP = t.FP_TRA(0), je = FP.Controls("GL_JE"), post = FP.Controls("POST")
        Using f = Shown(t)
            f.Controls.Add(FP)
            Click(post)
            Assert.Equal("POST", opened)
            For Each tile In {je, post}
                ' Menu item 0 adds a favorite, and the numbers follow the order of adding: GL_JE
                ' 1, POST 2.
                RightClick(tile) : tile.ContextMenuStrip.Items(0).PerformClick()
            Next
            Assert.Equal("GL_JE1,POST2", Favorites())
            ' Dropping POST on GL_JE gives POST the target's place: POST 1, GL_JE 2.
            GetType(MyTree).GetMethod("LBL_DRAG_DROP", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, {je, New DragEventArgs(New DataObject(post), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal("POST1,GL_JE2", Favorites())
            ' Menu item 1 removes POST; GL_JE keeps 2, as the others are not renumbered.
            RightClick(post) : post.ContextMenuStrip.Items(1).PerformClick()
            Assert.Equal("GL_JE2", Favorites())
            ' a new favorite comes after the highest one
            RightClick(post) : post.ContextMenuStrip.Items(0).PerformClick()
            Assert.Equal("GL_JE2,POST3", Favorites())
        End Using
    End Sub

    <Fact>
    Public Sub HomeGroupsTakeTheMenuHeightAndClearingReleasesTiles()
        Dim H As New ctrHome With {.Dock = DockStyle.Fill, .MenuHeight = 300}
        H.dtMenu = New DataTable : H.dtMenu.Columns.Add("sortkey", GetType(Integer)) : H.dtMenu.Columns.Add("Text")
        H.dtMenu.Rows.Add(1, "Transactions") : H.dtMenu.Rows.Add(2, "Maintain")
        H.dtMenuDetail = GetTable("ame_sys_menu", "var_name AS FrmSysName, var_text AS FrmName, var_status AS Status, int_sort AS SortKey", "int_sort")
        H.AddMenu()
        Using f = Shown(H)
            Assert.Equal({300, 300}, CType(H.Controls(0), TableLayoutPanel).GetRowHeights())
            Dim M As ctrMenu = H.Controls(0).Controls(0), tile = M.Controls.Find("GL_JE", True).Single
            M.ClearMenuDetails()
            ' ClearMenuDetails disposes the tiles rather than only removing them.
            Assert.True(tile.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub SysGenTicksTheGivenOrdersAndReturnsTheTicked()
        Sql("DELETE FROM ame_ap_po WHERE var_ven_cus = 'VT'")
        ' There are two open orders and one cancelled order for VT; only the open ones are listed.
        Sql("INSERT INTO ame_ap_po VALUES ('T1', CURDATE(), 'VT', 10, 'Open'), ('T2', CURDATE(), 'VT', 20, 'Open'), ('T3', CURDATE(), 'VT', 30, 'Cancelled')")
        Dim listed As String = ""
        ' The action given to Answer records the value and tick of each row, ticks row 0 and
        ' closes with OK.
        Answer(CType(Sub(f As Form)
                         Dim s As SYS_GEN = f
                         listed = String.Join(",", s.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value & "=" & r.Cells(0).Value))
                         s.DGV(0, 0).Value = True
                         s.DialogResult = DialogResult.OK
                     End Sub, Action(Of Form)))
        Using s As New SYS_GEN With {.ModuleId = "AP-PO"}
            s.T_VEN.Text = "VT" : s.Param.Add("T2")
            Assert.Equal(DialogResult.OK, s.ShowDialog())
            Assert.Equal("T1=False,T2=True", listed)
            ' After OK both rows are ticked: T1 by the handler and T2 from Param.
            Assert.True(s.DGV.Rows.Cast(Of DataGridViewRow).All(Function(r) r.Cells(0).Value = True))
        End Using
    End Sub

    <Fact>
    Public Sub AutoPayRefusesMoreThanTheAmountDue()
        ' BeginInvoke runs the clicks once the dialog's message loop is up: 150, above the 100 in
        ' the array passed to AUTOPAY, is refused, then 80 is accepted.
        Answer(CType(Sub(f As Form) f.BeginInvoke(New Action(Sub()
                                                               Dim ok As Button = f.Controls("B_OK")
                                                               f.Controls("T_CASH").Text = "150" : ok.PerformClick()
                                                               f.Controls("T_CASH").Text = "80" : ok.PerformClick()
                                                           End Sub)), Action(Of Form)), DialogResult.OK)
        Using d As New AUTOPAY({0, 100, 2})
            Assert.Equal(DialogResult.OK, d.ShowDialog())
            Assert.Contains("bigger than", Seen(1))
            Assert.Equal(80.0, d.Balance()(0))
        End Using
    End Sub
End Class
