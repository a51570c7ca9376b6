''' <summary>
''' The optional (user-defined) fields of a tab page: the pieces that LoadOptionField,
''' LoadOptionFieldValue, CheckRequireOptionField, ClearValueOptionalField and SaveOptionField hand
''' their rows to, and the handlers of the LIST / PARENT LIST and NUMBER fields. A field's panel in
''' FP has the field id as Tag; its editor is at column 1 of TBL, the name box of a PARENT LIST at
''' column 4. The choices of a list field are the rows of ame_mt_of_list.
''' </summary>
Partial Public Module CustomModule
    Partial Friend Class FieldForm
        Public Tab As TabPage
    End Class

    Private Function OptionFieldTable(ByVal TP As TabPage, ByVal int_id As Object) As MyTableLayoutPanel
        Dim FP As FlowLayoutPanel = TP.Controls.Item("FP")
        Dim PN As Panel = FP.Controls.Cast(Of Panel).Where(Function(x) x.Tag & "" = int_id & "").FirstOrDefault
        Return If(IsNothing(PN), Nothing, PN.Controls.Item("TBL"))
    End Function

    Private Function OptionListName(ByVal int_ofid As Object, ByVal var_value As String) As String
        Dim dt As DataTable = GetTable("ame_mt_of_list", "var_name", Nothing, {"int_ofid", "=", int_ofid, "AND", "var_value", "=", var_value}, Nothing, Nothing)
        Return If(dt.Rows.Count > 0, NullOK(dt(0)(0)), "")
    End Function

    ''' <summary>Puts each stored value (int_ofid, var_value) into its field.</summary>
    Friend Class afPanel
        Public Tab As TabPage
        Public FP As FlowLayoutPanel
        Public PN As Panel

        Sub ShowValue(ByVal r As DataRow)
            PN = FP.Controls.Cast(Of Panel).Where(Function(x) x.Tag & "" = r("int_ofid") & "").FirstOrDefault
            If IsNothing(PN) Then Exit Sub
            Dim TBL As MyTableLayoutPanel = PN.Controls.Item("TBL")
            Dim c As Control = TBL.GetControlFromPosition(1, 0)
            Dim v As String = NullOK(r("var_value"))
            If TypeOf c Is DateTimePicker Then
                ' A TIME value has no date: it is shown on today's date.
                If IsDate(v) Then CType(c, DateTimePicker).Value = If(CDate(v).Year = 1, Today.Add(CDate(v).TimeOfDay), CDate(v))
            Else
                c.Text = v
                Dim n As Control = TBL.GetControlFromPosition(4, 0)
                If Not IsNothing(n) Then n.Text = OptionListName(r("int_ofid"), v)
            End If
        End Sub
    End Class

    ''' <summary>True for a field that must be filled.</summary>
    Friend Function datCheck(ByVal r As DataRow) As Boolean
        Return ToInteger(r("tin_req")) = 1
    End Function

    ''' <summary>Keeps the first required field that is empty.</summary>
    Friend Class chkReqPanel
        Public tp As TabPage
        Public hasErr As Boolean
        Public constName As String
        Public ctrl As Control

        Sub chkData(ByVal r As DataRow)
            If hasErr Then Exit Sub
            If FindOptionFieldValue(tp, r("int_id"), r("var_type")) = "" Then
                hasErr = True
                constName = r("var_name")
                ctrl = FindOptionFieldControl(tp, r("int_id"))
            End If
        End Sub
    End Class

    ''' <summary>Empties a field's editor and its name box.</summary>
    Friend Sub ClearFieldPanel(ByVal p As Panel)
        Dim TBL As MyTableLayoutPanel = p.Controls.Item("TBL")
        Dim c As Control = TBL.GetControlFromPosition(1, 0)
        If TypeOf c Is DateTimePicker Then CType(c, DateTimePicker).Value = Now Else c.Text = ""
        Dim n As Control = TBL.GetControlFromPosition(4, 0)
        If Not IsNothing(n) Then n.Text = ""
    End Sub

    ''' <summary>Builds one row of ame_mt_of_value from each field of the tab page.</summary>
    Friend Class ofPanel
        Public var_num As String
        Public var_modid As FIELD_FORM
        Public Tab As TabPage

        Sub SaveOptionField(ByVal r As DataRow)
            Dim n As DataRow = Ds_OPT.Tables(0).NewRow
            n("var_modid") = var_modid.ToString
            n("var_num") = var_num
            n("int_ofid") = r("int_id")
            n("var_value") = FindOptionFieldValue(Tab, r("int_id"), r("var_type"))
            Ds_OPT.Tables(0).Rows.Add(n)
        End Sub
    End Class

    ''' <summary>Marks a filled value for insert; empty values are not stored.</summary>
    Friend Sub ForEachSaveTable(ByVal r As DataRow)
        If NullOK(r("var_value")) <> "" Then r.SetAdded()
    End Sub

#Region "Optional field handlers"
    Private Sub FIELD_KEYPRESS_SEARCH(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If e.KeyChar = Chr(13) Then FIELD_B_SEARCH_CLICK(sender, e)
    End Sub

    ''' <summary>Shows the field's choices under its text box; a pick fills the value and name.</summary>
    Private Sub FIELD_B_SEARCH_CLICK(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim TBL As MyTableLayoutPanel = sender.Parent
            Dim TP As TabPage = TBL.Parent.Parent.Parent
            FIELD_T_TEMP = TBL.GetControlFromPosition(1, 0)
            FIELD_T_N_TEMP = TBL.GetControlFromPosition(4, 0)
            OPT_CTRL = OPT_CTRL_KEYPRESS.T_LIST
            Dim dt As DataTable = GetTable("ame_mt_of_list", "var_value AS `Value`, var_name AS `Name`", "var_value", {"int_ofid", "=", TBL.Parent.Tag, "AND", "var_value", "LIKE", "%" & FIELD_T_TEMP.Text.Trim & "%"}, Nothing, Nothing)
            If dt.Rows.Count = 0 Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_NOT_FOU, FIELD_T_TEMP.Text.Trim) : Exit Sub
            FIELD_SHOW = New SHOW
            With FIELD_SHOW
                .TopLevel = False
                .Pro_TextBox = FIELD_T_TEMP
                .Pro_DT = dt
                .Pro_ProcedureName = FIELD_T_TEMP.Text.Trim
                .Location = TP.PointToClient(FIELD_T_TEMP.Parent.PointToScreen(New Point(FIELD_T_TEMP.Left, FIELD_T_TEMP.Bottom - 1)))
                .Width = FIELD_T_TEMP.Width
                Dim grid As CustomDataGridView = .Controls("DGV")
                AddHandler grid.CellDoubleClick, Sub(s, a) If a.RowIndex >= 0 Then FIELD_PICK(grid)
                AddHandler grid.KeyDown, Sub(s, a) If a.KeyCode = Keys.Enter Then FIELD_PICK(grid)
                TP.Controls.Add(FIELD_SHOW) : .BringToFront() : .Show()
                grid.Focus()
            End With
        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub

    Private Sub FIELD_PICK(ByVal grid As CustomDataGridView)
        If IsNothing(grid.CurrentRow) Then Exit Sub
        FIELD_T_TEMP.Text = NullOK(grid.CurrentRow.Cells(0).Value)
        If Not IsNothing(FIELD_T_N_TEMP) Then FIELD_T_N_TEMP.Text = NullOK(grid.CurrentRow.Cells(1).Value)
        FIELD_SHOW.Close()
        FIELD_T_TEMP.Focus()
    End Sub

    ''' <summary>Adds the typed value to the field's choices, its name asked through DESC.</summary>
    Private Sub FIELD_B_ADD_CLICK(ByVal sender As Object, ByVal e As EventArgs)
        Dim TBL As MyTableLayoutPanel = sender.Parent
        Dim T As TextBox = TBL.GetControlFromPosition(1, 0)
        If T.Text.Trim = "" Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_BLANK, "Value") : T.Focus() : Exit Sub
        If GetTable("ame_mt_of_list", "var_value", Nothing, {"int_ofid", "=", TBL.Parent.Tag, "AND", "var_value", "=", T.Text.Trim}, Nothing, Nothing).Rows.Count > 0 Then
            Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_EXIST, T.Text.Trim) : Exit Sub
        End If
        Using d As New DESC(T.Text.Trim)
            If d.ShowDialog <> DialogResult.OK Then Exit Sub
            InsertTable("ame_mt_of_list", "int_ofid", TBL.Parent.Tag, "var_value", T.Text.Trim, "var_name", d.T_DESC.Text.Trim)
            Dim n As Control = TBL.GetControlFromPosition(4, 0)
            If Not IsNothing(n) Then n.Text = d.T_DESC.Text.Trim
        End Using
        Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_INS, "value", T.Text.Trim)
    End Sub

    Private Sub FIELD_KEYPRESS(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        DoubleInput(e, sender)
    End Sub

    ''' <summary>A NUMBER field is edited without its thousands separators.</summary>
    Private Sub FIELD_MOUSEDOWN(ByVal sender As Object, ByVal e As MouseEventArgs)
        If sender.Text <> "" Then sender.Text = ToDFNum(sender.Text)
    End Sub

    Private Sub FIELD_LEAVE(ByVal sender As Object, ByVal e As EventArgs)
        If sender.Text <> "" Then sender.Text = ToDoubleFormat(ToDFNum(sender.Text))
    End Sub
#End Region
End Module
