' One window with the library's controls and the dialogs that no screen of the program opens, on
' the lab_ame database. Every event writes one line to the status bar and to the console.
Module Example
    ''' <summary>
    ''' Status is the single status bar that every event writes to through Say. It is the last
    ''' control added to the window.
    ''' </summary>
    ReadOnly Status As New Label With {.Dock = DockStyle.Bottom, .Height = 26, .BackColor = Color.LightYellow, .Font = New Font("Segoe UI", 10)}
    ''' <summary>
    ''' These fields keep dialog state between button clicks. SYS_GEN reads Vendor and Picked, and
    ''' on OK it writes them back along with Due. AUTOPAY reads Due, and DESC reads and replaces
    ''' Memo. Before any SYS_GEN pick, Due is 0.
    ''' </summary>
    Dim Picked As New List(Of Object), Vendor As String = "V001", Due As Double, Memo As String = "Paid by cash"

    Sub Say(Line As String)
        Status.Text = Line : Console.WriteLine(Line)
    End Sub

    ''' <summary>
    ''' COUNT(*) without GROUP BY always returns one row, so Rows(0)(0) is the count. Cond is handed
    ''' to GetTable as a flat list of name, operator and value entries, with a connector between
    ''' conditions.
    ''' </summary>
    Function Cnt(Table As String, ParamArray Cond() As Object) As Object
        Return GetTable(Table, "COUNT(*)", Nothing, Cond).Rows(0)(0)
    End Function

    Sub Main(Args As String())
        ' The first argument is the user whose favorites are read and counted. Without one, ADMIN
        ' is used.
        UID = If(Args.Length > 0, Args(0), "ADMIN")
        Dim W As New Form With {.Text = "CustomClass controls", .Size = New Size(1590, 990), .StartPosition = FormStartPosition.Manual, .BackColor = Color.White}
        Dim Side As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Dim Home As New TableLayoutPanel With {.Dock = DockStyle.Top, .Height = 520, .ColumnCount = 1, .RowCount = 3}
        ' The three equal rows hold the three panels of one category, taken from FP_TRA, FP_MT and
        ' FP_ST at the same index.
        For i = 1 To 3 : Home.RowStyles.Add(New RowStyle(SizeType.Percent, 33)) : Next
        Dim Middle As New Panel With {.Dock = DockStyle.Left, .Width = 480}

        ' MyTree: categories with their tiles; Favorites come from ame_sys_menu_fev.
        Dim Tree As New MyTree With {.Dock = DockStyle.Left, .Width = 230, .ITEM_HEIGHT = 46}
        ' With no condition, GetTable builds no WHERE clause, so all menu rows load in int_sort
        ' order. The same table is reused as ctrHome's detail rows.
        Dim Menu As DataTable = GetTable("ame_sys_menu", "var_cat AS Name, var_name AS FrmSysName, var_text AS FrmName, var_tag AS FrmTag, var_status AS Status, int_sort AS SortKey", "int_sort")
        Dim Cats As New DataTable : Cats.Columns.Add("Name") : Cats.Columns.Add("Text")
        ' FEV is the only category whose panels are refilled on click, by ShowFavorites.
        Cats.Rows.Add("GL", "General Ledger") : Cats.Rows.Add("AP", "Accounts Payable") : Cats.Rows.Add("FEV", "Favorites")
        Tree.LOAD_ITEM(Cats, Menu)
        AddHandler Tree.CLICK_ITEM_HOME, Sub(s, e) Say("MyTree CLICK_ITEM_HOME: " & s.Name & " (" & s.Text & ")")
        AddHandler Tree.CLICK_ITEM, Sub(s, e)
                                        ' The clicked item's Name is looked up among the FP_ST
                                        ' panels, and the same index picks its FP_TRA and FP_MT
                                        ' panels. FindIndex gives -1 when no panel has that name.
                                        Dim i = Tree.FP_ST.FindIndex(Function(p) p.Name = s.Name)
                                        ' Favorites are rebuilt from the database on each click,
                                        ' so the panels reflect the stored rows at the time of the
                                        ' click.
                                        If s.Name = "FEV" Then ShowFavorites(Tree, i)
                                        ' Clearing first keeps the area to one category. Each
                                        ' panel then takes its fixed row, 0 to 2.
                                        Home.Controls.Clear()
                                        Home.Controls.Add(Tree.FP_TRA(i), 0, 0) : Home.Controls.Add(Tree.FP_MT(i), 0, 1) : Home.Controls.Add(Tree.FP_ST(i), 0, 2)
                                        Say("MyTree CLICK_ITEM: " & s.Text)
                                    End Sub
        ' The first child of the tree's first control is marked selected, and the index-0 panels
        ' fill the home area, so a category is shown before any click.
        CType(Tree.Controls(0).Controls(0), MyLabel).IsSelected = True
        Home.Controls.Add(Tree.FP_TRA(0), 0, 0) : Home.Controls.Add(Tree.FP_MT(0), 0, 1) : Home.Controls.Add(Tree.FP_ST(0), 0, 2)
        ' This gathers the context menu of every tile in all three panel lists, plus the tree's
        ' own CMTS. Distinct reduces a menu shared by many tiles to one entry, so each item gets
        ' one handler and writes one line per click.
        For Each M In Tree.FP_TRA.Concat(Tree.FP_MT).Concat(Tree.FP_ST).SelectMany(Function(p) p.Controls.Cast(Of Control)).Select(Function(c) c.ContextMenuStrip).Append(Tree.CMTS).Distinct
            For Each It As ToolStripItem In M.Items
                ' SourceControl is the control the menu was opened on, so its text names the tile.
                ' The count is read again on each click, as SELECT COUNT(*) FROM ame_sys_menu_fev
                ' WHERE var_uid = @Field1.
                AddHandler It.Click, Sub(s, e) Say(s.Text & ": " & s.Owner.SourceControl.Text & " - " & Cnt("ame_sys_menu_fev", "var_uid", "=", UID) & " favorites stored")
            Next
        Next

        ' ctrHome: one group per status, tiles from ame_sys_menu.
        Dim H As New ctrHome With {.Dock = DockStyle.Fill}
        ' The two sortkey rows define the groups. Both tables are set before AddMenu is called.
        H.dtMenu = New DataTable : H.dtMenu.Columns.Add("sortkey", GetType(Integer)) : H.dtMenu.Columns.Add("Text")
        H.dtMenu.Rows.Add(1, "Transactions") : H.dtMenu.Rows.Add(2, "Maintain")
        H.dtMenuDetail = Menu : H.AddMenu()
        AddHandler H.Click_Menu, Sub(s, e) Say("ctrHome Click_Menu: " & s.Name)
        Middle.Controls.AddRange({H, Home})

        ' ctrCustomTree: a branch that opens and closes, and an open-windows item.
        Dim CT As New ctrCustomTree With {.Dock = DockStyle.Left, .Width = 200, .ItemHeight = 30, .SubMenuSpace = 15, .ShowCheckBox = False}
        ' The first argument names the parent: empty for a top-level branch, and OW or GL for the
        ' items under those branches, which are added after them.
        CT.AddItem("", "OW", "Open Windows", "", "", "", "", False, "")
        CT.AddItem("OW", "EXAMPLE", "This example", "", "", "", "", True, "1")
        CT.AddItem("", "GL", "General Ledger", "", "", "", "", False, "")
        CT.AddItem("GL", "GL_JE", "Make Journal Entry", "", "", "", "", True, "GL_JE")
        CT.AddItem("GL", "POST", "Post Transactions", "", "", "", "", True, "POST")
        ' PNList's first visible entry names the open branch. When every branch is closed it is
        ' Nothing, which & joins as an empty string.
        AddHandler CT.Item_Clicked, Sub(s, e) Say("ctrCustomTree Item_Clicked: " & s.TextMiddle & ", branch open: " & CT.PNList.Where(Function(p) p.Visible).Select(Function(p) p.Name).FirstOrDefault)

        Dim MP As New CustomClass.Controls.MonthPicker
        AddHandler MP.SelectedMonthChanged, Sub(s, e) Say("MonthPicker: " & MP.SelectedDate.ToString("MMMM yyyy"))

        ' ValueIndex 0 and DisplayIndex 1 point at var_id and var_name in the table loaded next.
        Dim G As New GroupCheckBox With {.ValueIndex = 0, .DisplayIndex = 1, .ColumnCount = 1}
        G.list = GetTable("ame_mt_ven", "var_id, var_name", "var_id")
        ' listChecked is read in full each time, so the line lists every vendor still checked, not
        ' just the one that changed.
        AddHandler G.ItemCheckChange, Sub(s, e) Say("GroupCheckBox listChecked: " & String.Join(", ", G.listChecked.Rows.Cast(Of DataRow).Select(Function(r) r!value)))

        Dim B As New MyButton With {.Size = New Size(70, 70), .IMG = SystemIcons.Information.ToBitmap}
        AddHandler B.Click_Menu, Sub(s, e) Say("MyButton Click_Menu")
        Dim BT As New MyButton_Text With {.Size = New Size(160, 40), .Text_Button = "MyButton_Text", .Font_Color = Color.White, .BackColor1 = Color.SteelBlue, .Curvature = 10}
        AddHandler BT.Click_Menu, Sub(s, e) Say("MyButton_Text Click_Menu")

        Dim Tabs As New FlowLayoutPanel With {.Size = New Size(240, 34)}
        For Each T In {"Orders", "Payments"}
            Dim TH As New MyTabHeader With {.Text = T, .Size = New Size(100, 30), .TextAlign = ContentAlignment.MiddleCenter}
            AddHandler TH.Click, Sub(s, e) Say("MyTabHeader Click: " & s.Text)
            Tabs.Controls.Add(TH)
        Next
        Dim LP As New Panel With {.Size = New Size(260, 46)}
        Dim L As New MyLabel With {.Text = "MyLabel", .REM_COUNT = 3, .IMG1 = SystemIcons.Question.ToBitmap, .IMG2 = SystemIcons.Question.ToBitmap}
        AddHandler L.Click, Sub(s, e) Say("MyLabel Click, IsSelected " & L.IsSelected)
        LP.Controls.Add(L)
        Dim PB As New MyPictureBox With {.Size = New Size(70, 70), .IMG_Size = New Size(64, 64), .IMG_FrameSize = 3, .FrameColor = Color.Firebrick, .IMG = SystemIcons.Shield.ToBitmap}

        ' This box is set for decimal input, and the next one for integers only.
        Dim TB As New CustomTextBox With {.CustomTextBoxInputNumber = True}
        TB.T_2.Text = "USD"
        AddHandler TB.MyKeyUp, Sub(s, e) Say("CustomTextBox: " & s.Text)
        Dim TI As New CustomTextBox With {.CustomTextBoxInputNumberInteger = True}
        TI.T_2.Text = "PCS"
        AddHandler TI.MyKeyUp, Sub(s, e) Say("CustomTextBox integer: " & s.Text)

        ' OW_ITEM: open-window items, each at index 1 of its panel under a close mark, one with a
        ' reminder count; MyRow: + and - change the quantity, x removes the row. Each list is a
        ' MyFlowLayoutPanel, which keeps its rows as wide as itself.
        Dim OL As New MyFlowLayoutPanel, RL As New MyFlowLayoutPanel With {.AutoScroll = True, .BorderStyle = BorderStyle.FixedSingle}
        For Each N In {"Journal Entry", "Reminders"}
            ' Only the Reminders item gets a REM_COUNT of 4; the other keeps 0.
            Dim OW As New OW_ITEM With {.Text = N, .Dock = DockStyle.Fill, .BackColor = Color.White, .BOTTOM_BORDER = True, .Image = SystemIcons.Application.ToBitmap, .IMG_SIZE = New Size(22, 22), .IMG_LOCATION = New Point(6, 4), .TEXT_LOCATION = New Point(42, 7), .ForeColor_Seleted = Color.White, .Selected_BackColor = Color.SteelBlue, .REM_COUNT = If(N = "Reminders", 4, 0)}
            ' The selected list scans every panel left in OL and takes the OW_ITEM at index 1 of
            ' each. That holds because each panel's controls are added as X, then OW.
            AddHandler OW.MouseClick, Sub(s, e) Say("OW_ITEM click: " & s.Text & " (" & s.REM_COUNT & " reminders), selected: " & String.Join(", ", OL.Controls.Cast(Of Panel).Select(Function(p) CType(p.Controls(1), OW_ITEM)).Where(Function(o) o.IsSelected).Select(Function(o) o.Text)))
            Dim OP As New Panel With {.Height = 30, .Margin = New Padding}, X As New Label With {.Text = "x", .Dock = DockStyle.Right, .Width = 18, .BackColor = Color.White, .TextAlign = ContentAlignment.MiddleCenter}
            ' The lambda captures this iteration's own OP, so each x removes only its own panel.
            ' The removal raises OL's ControlRemoved handler below.
            AddHandler X.Click, Sub(s, e) OL.Controls.Remove(OP)
            OP.Controls.AddRange({X, OW}) : OL.Controls.Add(OP)
        Next
        For Each r As DataRow In GetTable("ame_mt_ite", "var_name", "var_id").Rows
            ' Every row starts at quantity 1, matching the label text "name x 1".
            Dim Row As New MyRow(r) With {.Height = 40, .No = 1}, Txt As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .Text = r(0) & " x 1"}
            For Each P In {Row.B_MIN, Row.B_PLUS, Row.B_DEL}
                ' The button's Name minus its first two characters picks the glyph. X is 80 plus
                ' 30 times the button's index in the row's controls, and the right anchor keeps
                ' the buttons at the right edge when the row widens.
                P.Image = Glyph(P.Name.Substring(2)) : P.Location = New Point(80 + 30 * Row.Controls.IndexOf(P), 0) : P.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            Next
            Dim Qty As EventHandler = Sub(s, e)
                                          ' Plus adds 1 and minus takes 1, but Math.Max keeps the
                                          ' quantity at 1 or more: from 1, minus gives Max(0, 1) =
                                          ' 1, and from 2, plus gives 3. The label is rebuilt from
                                          ' the item name each time.
                                          Row.No = Math.Max(Row.No + If(s Is Row.B_PLUS, 1, -1), 1) : Txt.Text = r(0) & " x " & Row.No
                                          Say("MyRow " & s.Name & ": " & Txt.Text)
                                      End Sub
            ' One handler serves both buttons and tells them apart by the sender. B_DEL gets no
            ' handler here.
            AddHandler Row.B_PLUS.Click, Qty : AddHandler Row.B_MIN.Click, Qty
            Row.Controls.Add(Txt) : RL.Controls.Add(Row)
        Next
        ' ControlRemoved fires after the panel leaves OL, so Count already excludes it.
        ' Controls(1) of the removed panel is its OW_ITEM.
        AddHandler OL.ControlRemoved, Sub(s, e) Say("OW_ITEM closed: " & e.Control.Controls(1).Text & ", " & OL.Controls.Count & " open")
        ' Index 3 of the removed row is read as the quantity label. This relies on the row holding
        ' exactly three controls before Txt was added.
        AddHandler RL.ControlRemoved, Sub(s, e) Say("MyRow removed: " & e.Control.Controls(3).Text & ", " & RL.Controls.Count & " rows left")
        ' Each row is 40 high, so RL gets one row height per item plus 2 pixels for its single
        ' border: 3 items give 122.
        OL.Size = New Size(240, 62) : RL.Size = New Size(320, RL.Controls.Count * 40 + 2)

        ' CustomDataGridView: tick column with a header check box, a CalendarColumn, number columns.
        Dim D As New CustomDataGridView With {.Size = New Size(640, 190), .IsDisplayRowNumber = True, .Anchor = AnchorStyles.None, .AllowUserToAddRows = False}
        GridHeader(D, {"", "Date", "Item", "Qty", "Amount"}, {4, 12, 20, 8, 12}, {"", "Date"}, {ColumnType.CheckBox, ColumnType.DateTimePicker})
        ' Indexes 3 and 4 are the Qty and Amount columns of the header list, formatted N0 and N2.
        D.IsNumberIntegerIndex = {3} : D.IsNumberIntegerFormatIndex = {"N0"}
        D.IsNumberDoubleIndex = {4} : D.IsNumberDoubleFormatIndex = {"N2"}
        For Each r As DataRow In GetTable("ame_mt_ite", "var_name", "var_id").Rows
            ' The cell values follow the column order: unticked, today's date, item name, quantity
            ' 1 and amount 10.
            Dim Row As New DataGridViewRow : Row.CreateCells(D, False, Today, r(0), 1, 10.0) : D.Rows.Add(Row)
        Next
        ' Header events, with RowIndex below 0, are skipped. The row number shown is 1-based
        ' because + binds tighter than &, so row index 2 prints as 3.
        AddHandler D.CellValueChanged, Sub(s, e) If e.RowIndex >= 0 Then Say("CustomDataGridView row " & e.RowIndex + 1 & " " & D.Columns(e.ColumnIndex).HeaderText & " = " & D(e.ColumnIndex, e.RowIndex).FormattedValue)

        ' Optional fields of vendor V001 on a page of their own, with room for their rows and the
        ' choices shown under a list field; the other controls on the first page.
        Dim TC As New TabControl With {.Dock = DockStyle.Fill}
        Dim TP As New TabPage("Optional fields of vendor V001") With {.Width = 1150}
        TC.TabPages.AddRange({New TabPage("Controls") With {.BackColor = Color.White}, TP})
        ' Fields are laid out on TP before their stored values for V001 are filled in. The same
        ' page is later passed to every dialog button.
        LoadOptionField(TP, FIELD_FORM.MT_VEN) : LoadOptionFieldValue(TP, FIELD_FORM.MT_VEN, "V001")

        Dim Buttons As New FlowLayoutPanel With {.Size = New Size(640, 36)}
        For Each Act In {"Save optional fields", "SYS_GEN", "DESC", "AUTOPAY"}
            Dim BB As New Button With {.Text = Act, .AutoSize = True}
            ' Each button's text is its Select Case key in Dialogs, so a label changed here must
            ' also change there.
            AddHandler BB.Click, Sub(s, e) Dialogs(s.Text, TP)
            Buttons.Controls.Add(BB)
        Next

        Side.Controls.AddRange({MP, G, B, BT, Tabs, LP, PB, OL, TB, TI, RL, Buttons, D})
        TC.TabPages(0).Controls.AddRange({Side, Middle})
        ' TC, docked Fill, is first in the collection, so it is docked last and takes the room
        ' left by Status, Tree and CT.
        W.Controls.AddRange({TC, CT, Tree, Status})
        Application.Run(W)
    End Sub

    Function Glyph(C As String) As Bitmap
        ' The bitmap is 30 by 40, the same height as each MyRow.
        Glyph = New Bitmap(30, 40)
        Using G = Graphics.FromImage(Glyph) : G.DrawString(If(C = "DEL", "x", If(C = "MIN", "-", "+")), New Font("DejaVu Sans", 16, FontStyle.Bold), Brushes.SteelBlue, 4, 6) : End Using
    End Function

    Sub ShowFavorites(Tree As MyTree, i As Integer)
        ' The category's three panels are emptied first, so repeated clicks don't duplicate tiles.
        Dim Groups = {Tree.FP_ST(i), Tree.FP_MT(i), Tree.FP_TRA(i)}
        For Each P In Groups : P.Controls.Clear() : Next
        ' Only the current user's favorites are read, in int_sort order, through the same
        ' one-condition form that Cnt uses.
        For Each r As DataRow In GetTable("ame_sys_menu_fev", "var_name, var_text, var_tag, var_status", "int_sort", {"var_uid", "=", UID}).Rows
            Dim lb As MyHome = Tree.LBL_PROPERTY()
            lb.Name = r!var_name : lb.Text = r!var_text : lb.Tag = r!var_tag
            ' Each drop re-reads the favorites ordered by var_status, then int_sort, so the line
            ' shows the order currently stored.
            AddHandler lb.DragDrop, Sub(s, e) Say("Favorites reordered: " & String.Join(", ", GetTable("ame_sys_menu_fev", "var_text", "var_status, int_sort", {"var_uid", "=", UID}).Rows.Cast(Of DataRow).Select(Function(x) x(0))))
            ' Each row goes to the panel whose Tag equals its var_status. First throws when no
            ' panel matches.
            Groups.First(Function(p) p.Tag = r!var_status).Controls.Add(lb)
        Next
    End Sub

    Sub Dialogs(Act As String, TP As TabPage)
        Select Case Act
            Case "Save optional fields"
                ' A True result from the check stops here, with nothing saved.
                If CheckRequireOptionField(TP, FIELD_FORM.MT_VEN) Then Exit Sub
                SaveOptionField(TP, FIELD_FORM.MT_VEN, "V001")
                ' Cnt passes seven entries: two conditions joined by AND. GetTable's loop starts
                ' at 0 and 3 and writes var_modid = @Field1 AND var_num = @Field2, bound to MT_VEN
                ' and V001.
                Say("SaveOptionField: " & Cnt("ame_mt_of_value", "var_modid", "=", "MT_VEN", "AND", "var_num", "=", "V001") & " values stored for V001")
            Case "SYS_GEN"
                With New SYS_GEN With {.ModuleId = "AP-PO"}
                    ' The earlier picks and vendor are passed in, so the dialog starts from the
                    ' last accepted choice.
                    .T_VEN.Text = Vendor : .Param.AddRange(Picked)
                    If .ShowDialog = DialogResult.OK Then
                        ' Ticked rows are those whose first cell is True. Unticked rows add
                        ' nothing to Due.
                        Dim Rows = .DGV.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells(0).Value = True).ToList
                        Vendor = .T_VEN.Text : Picked = Rows.Select(Function(r) r.Cells(1).Value).ToList
                        ' Due is the Amount total of the ticked rows: 10 and 25.5 give 35.50, and
                        ' no ticked row gives 0.
                        Due = Rows.Sum(Function(r) CDbl(r.Cells("Amount").Value))
                        Say("SYS_GEN picked " & String.Join(", ", Picked) & " of " & Vendor & ", amount due " & Due.ToString("N2"))
                    Else : Say("SYS_GEN cancelled")
                    End If
                End With
            Case "DESC"
                With New DESC(Memo)
                    ' On OK, Memo takes the edited text and becomes the starting text next time.
                    ' On cancel, it keeps its value.
                    If .ShowDialog = DialogResult.OK Then Memo = .T_DESC.Text : Say("DESC: " & Memo) Else Say("DESC cancelled")
                End With
            Case "AUTOPAY"
                ' Due comes from the last accepted SYS_GEN, or 0 before any.
                With New AUTOPAY({0, Due, 2})
                    If .ShowDialog = DialogResult.OK Then Say("AUTOPAY cash " & .Balance()(0).ToString("N2") & " of amount due " & Due.ToString("N2")) Else Say("AUTOPAY cancelled")
                End With
        End Select
    End Sub
End Module
