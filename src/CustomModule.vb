' Shared helpers for a WinForms client backed by MySQL. The module holds state every form reads:
' the main MDI window F, configuration values and report tables. Its routines build and configure
' grid columns, clear, enable or show groups of controls, fill combo boxes, run validation checks
' and find MDI children. Data comes in through GetTable, GetProcedure and GetFunction calls. Each
' validation function shows a warning and returns True when its check fails, so callers stop on
' True. MdiForm must run before GetChild or GridProperty, because both read F.
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports Lib1
Imports System.Drawing.Printing
Imports System.Drawing
Imports MT.Printing
Imports System.ComponentModel
Imports System.Management
Imports System.IO
Imports Newtonsoft.Json
Imports MT
Imports Timer = System.Timers.Timer
Imports SYSMAIN

Partial Public Module CustomModule
    Public UID As String
    'Connection Modules
    Public ConString As String = "SERVER=localhost;PORT=3306;USERNAME=root;PASSWORD='';DATABASE=lab_ame;CharacterSet=utf8;CheckParameters=False;convert zero datetime=True;"
    Public AppMsg As String = "Mimetix AME"
    Public Custom_Database As String
    Public System_EnableLotNumber As Boolean
    Public Custom_Client As String
    Public System_DefaultVAT As Double
    ''' <summary>
    ''' Main window, assigned by MdiForm; GetChild reads its MdiChildren and GridProperty reads its
    ''' Tag, so both fail with a null reference before MdiForm has run.
    ''' </summary>
    Public F As SYS_MAIN
    Public MyLabelReminder As Label
    Public P_DEC_PER_SYS As Int32 = 12
    Private _ServerMac As String = ""
    Private _Cloud As Boolean = False
    Private _LimitUser As String
    Public Property ServerMac As String
        Set(ByVal value As String)
            _ServerMac = value
        End Set
        Get
            Return _ServerMac
        End Get
    End Property

    Property LimitUser As String
        Set(ByVal value As String)
            _LimitUser = value
        End Set
        Get
            Return _LimitUser
        End Get
    End Property

    Property Cloud As String
        Set(ByVal value As String)
            _Cloud = value
        End Set
        Get
            Return _Cloud
        End Get
    End Property

    Private _DTRep As DataTable
    Public Property DTRep As DataTable
        Set(ByVal value As DataTable)
            _DTRep = value
        End Set
        Get
            Return _DTRep
        End Get
    End Property
    Private _DTRepMenu As DataTable
    Public Property DTRepMenu As DataTable
        Set(ByVal value As DataTable)
            _DTRepMenu = value
        End Set
        Get
            Return _DTRepMenu
        End Get
    End Property

    Public ProcedureName As String
    Public Param As List(Of Object)
    Private Da_OPT As MySqlDataAdapter()
    Private Ds_OPT As DataSet
    Private FIELD_T_TEMP As TextBox
    Private FIELD_T_N_TEMP As TextBox
    Private FIELD_SHOW As SHOW
    Private OPT_CTRL As OPT_CTRL_KEYPRESS
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds one more slot than OFFSET has names; with three
    ''' names it has indexes 0 to 3.
    ''' </summary>
    Public ARR_INDEX As Integer() = New Integer([Enum].GetNames(GetType(OFFSET)).Length) {}
    Public ColumnName As String = ""

#Region "BASED COMMAND"
    ''' <summary>
    ''' Turns on overflow, so items that do not fit move into the overflow drop-down. Every
    ''' top-level item gets an automatic tooltip. Cast(Of ToolStripMenuItem) throws
    ''' InvalidCastException if a top-level item is any other ToolStripItem type.
    ''' </summary>
    Public Sub MyOverFlowMenuStrip(ByVal pMenuStrip As System.Windows.Forms.MenuStrip)
        pMenuStrip.CanOverflow = True
        pMenuStrip.Items.Cast(Of ToolStripMenuItem).ToList.ForEach(Sub(m)
                                                                       m.AutoToolTip = True
                                                                   End Sub)
    End Sub

    ''' <summary>
    ''' Shows the number of files in an attachment folder as a red badge on the menu item. The
    ''' previous badge is detached and disposed first, so repeated calls do not pile up GDI bitmaps.
    ''' A status of "deleted", in any letter case, or a missing config row or folder leaves the item
    ''' with no image.
    ''' </summary>
    Public Sub MyAttachFile(pFolderName As String, pStatus As String, pAttach As ToolStripMenuItem)
        Dim OldImage As Image = pAttach.Image
        pAttach.Image = Nothing
        If Not IsNothing(OldImage) Then OldImage.Dispose()
        If pStatus.ToLower <> "deleted" Then
            ' The base path is the first column of the IMG_PATH row in ame_sys_config. The folder
            ' is that path, a backslash and pFolderName.
            Dim DT As DataTable = GetTable("ame_sys_config", "var_name", Nothing, {"var_id", "=", "IMG_PATH"}, Nothing, Nothing)
            If DT.Rows.Count > 0 Then
                Dim FolderName As String = DT(0)(0) & "\" & pFolderName
                If DirectoryExists(FolderName) Then
                    ' Only files directly in the folder are counted; subfolders and their contents
                    ' are ignored.
                    Dim FileCount As Int32 = Directory.GetFiles(FolderName).Length
                    If FileCount > 0 Then
                        Dim Fnt As New Font("Segoe UI", 9, FontStyle.Bold)
                        Dim SizeText = TextRenderer.MeasureText(FileCount, Fnt)
                        ' The badge is at least 20 px wide, so a one-digit count still gives a
                        ' readable box. Example: a text width of 9 gives a 20 px bitmap, with the
                        ' text drawn at x = (20 - 9) / 2 + 1 = 6.5.
                        Dim Bm As New Bitmap(If(SizeText.Width < 20, 20, SizeText.Width), SizeText.Height + 1)
                        Dim G As Graphics = Graphics.FromImage(Bm)
                        G.Clear(Color.Red)
                        Dim Brs As Brush = New SolidBrush(Color.White)
                        G.DrawString(FileCount, Fnt, Brs, (Bm.Width - SizeText.Width) / 2 + 1, 0)
                        G.Save()
                        G.Dispose()
                        Brs.Dispose()
                        Fnt.Dispose()

                        ' The menu item now holds the bitmap; the next call disposes it before
                        ' drawing a new one.
                        pAttach.Image = Bm
                        pAttach.ImageAlign = ContentAlignment.MiddleRight
                        pAttach.ImageScaling = ToolStripItemImageScaling.None
                        pAttach.TextImageRelation = TextImageRelation.ImageBeforeText
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "CUSTOM DATAGRIDVIEW"
    ''' <summary>
    ''' Rebuilds all columns from parallel arrays. ColumnName and ColumnWidth are indexed together.
    ''' CalendarCol lists the names that need a special column, and CT gives the type of each one.
    ''' Names not in CalendarCol become plain text columns. Columns are added in order after Clear,
    ''' so dgv.Columns(i) is always the column just added.
    ''' </summary>
    Public Sub GridHeader(dgv As CustomDataGridView, ColumnName As String(), ColumnWidth As Integer(), CalendarCol() As String, CT() As ColumnType, Optional DefaultValue() As Object = Nothing)
        dgv.Columns.Clear()
        For i As Integer = 0 To ColumnName.Length - 1
            Dim b As Boolean = False
            For Each Str As String In CalendarCol
                If ColumnName(i) = Str And CT(Array.IndexOf(CalendarCol, Str)) = ColumnType.DateTimePicker Then
                    dgv.Columns.Add(New CalendarColumn With {.Name = ColumnName(i), .HeaderText = ColumnName(i)})
                    ' Widths are given in units of ten pixels, so a width of 15 becomes 150 px.
                    dgv.Columns(i).Width = ColumnWidth(i) * 10
                    b = True
                    Exit For
                ElseIf ColumnName(i) = Str And CT(Array.IndexOf(CalendarCol, Str)) = ColumnType.CheckBox Then
                    dgv.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = ColumnName(i), .HeaderText = ColumnName(i)})
                    dgv.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    dgv.Columns(i).Width = ColumnWidth(i) * 10
                    b = True
                    Exit For
                ElseIf ColumnName(i) = Str And CT(Array.IndexOf(CalendarCol, Str)) = ColumnType.ComboBox Then
                    Dim Col As New DataGridViewComboBoxColumn
                    Col.Name = ColumnName(i)
                    Col.HeaderText = ColumnName(i)
                    Col.FlatStyle = FlatStyle.Flat
                    With Col
                        ' With no DefaultValue, the combo column gets no item source.
                        If Not IsNothing(DefaultValue) Then
                            ' DefaultValue is parallel to CalendarCol. An array entry becomes this
                            ' column's item list; any other entry makes the whole DefaultValue
                            ' array the data source.
                            Dim TipeData = DefaultValue(Array.IndexOf(CalendarCol, Str)).GetType()
                            If TipeData.IsArray Then
                                Dim arr() As Object = DefaultValue(Array.IndexOf(CalendarCol, Str))
                                .DataSource = arr
                            Else
                                .DataSource = DefaultValue
                            End If
                        End If
                    End With
                    dgv.Columns.Add(Col)
                    dgv.Columns(i).Width = ColumnWidth(i) * 10
                    b = True
                    Exit For

                End If
            Next
            If Not b Then
                dgv.Columns.Add(ColumnName(i), ColumnName(i))
                dgv.Columns(i).Width = ColumnWidth(i) * 10
            End If

        Next
    End Sub

    ''' <summary>
    ''' Simple overload that builds plain text columns only, with the same ten-pixel width units.
    ''' </summary>
    Public Sub GridHeader(dgv As CustomDataGridView, ColumnName As String(), ColumnWidth As Integer())
        dgv.Columns.Clear()
        For i As Integer = 0 To ColumnName.Length - 1
            dgv.Columns.Add(ColumnName(i), ColumnName(i))
            dgv.Columns(i).Width = ColumnWidth(i) * 10
        Next
    End Sub

    ''' <summary>
    ''' Lays out a grid from the ame_sys_grid rows for ModuleId and Type, in int_sortor order. It
    ''' builds the headers first, then applies visibility, read-only, button, number-format and
    ''' display-order settings.
    ''' </summary>
    Public Sub GridProperty(ModuleId As String, Type As String, Dgv As CustomDataGridView)
        ' Returns one row whose column names are decimal keys; each value is the number of
        ' decimals used in a format string.
        Dim DtCols As DataTable = GetProcedure("AME_PRO_LOAD_CUR_RATE_DEC", "P1", "DEC_DEF", "P2", "").Tables(0)
        Dim DT As DataTable = GetTable("ame_sys_grid", "var_id, var_desc, var_columntype, var_deckey, int_width, " & _
                      "int_displayindex, tin_visible, tin_readonly, tin_showbutton, " & _
                      "COALESCE(var_sys_module, '') AS `var_sys_module`, COALESCE(int_currentcell, -1) AS `int_currentcell`", _
                      "int_sortor", {"var_modid", "=", ModuleId, "AND", "var_type", "=", Type}, Nothing, Nothing)
        Dim LT As New List(Of ColumnType)
        Dim LS As New List(Of String)

        ' Rows typed "combobox" become combo columns. DefaultValue is Nothing here, so these
        ' columns start with no items.
        DT.Rows.Cast(Of DataRow).Where(Function(c) c("var_columntype") = "combobox").ToList.ForEach(Sub(d)
                                                                                                        LT.Add(ColumnType.ComboBox)
                                                                                                        LS.Add(d.Item("var_desc").ToString)
                                                                                                    End Sub)
        GridHeader(Dgv, DT.Rows.Cast(Of DataRow).Select(Function(c) c("var_desc").ToString).ToArray, _
                    DT.Rows.Cast(Of DataRow).Select(Function(c) CType(c("int_width"), Integer)).ToArray, _
                    LS.ToArray, LT.ToArray, Nothing)

        Dim Arr As New List(Of String)
        Dim ArrIndex As New List(Of Integer)

        Dim Arr1 As New List(Of String)
        Dim ArrIntIndex As New List(Of Integer)

        Dim ArrButtonIndex As New List(Of Integer)

        Dim Arrvisible As New List(Of Integer)
        Dim ArrReadOnly As New List(Of Integer)

        Dim Dc As New Dictionary(Of Int32, Int32)

        ' var_id is used as an index into Dgv.Columns, so it must equal the column's position in
        ' the int_sortor order, or the settings land on the wrong column.
        For Each dr As DataRow In DT.Rows
            ' With no var_sys_module, tin_visible decides visibility. With one, the column is
            ' shown only when the main window's Tag equals it, whatever tin_visible says.
            If dr("var_sys_module") = "" Then
                If dr("tin_visible") = False Then
                    Arrvisible.Add(CType(dr("var_id"), Integer))
                End If
            Else
                If F.Tag <> dr("var_sys_module") Then
                    Arrvisible.Add(CType(dr("var_id"), Integer))
                End If
            End If

            If dr("tin_readonly") = True Then
                ArrReadOnly.Add(CType(dr("var_id"), Integer))
            End If

            If dr("tin_showbutton") = True Then
                ArrButtonIndex.Add(CType(dr("var_id"), Integer))
            End If

            ' A deckey of "-1" means no number format. A key that names a DtCols column gives "N"
            ' plus its value, so a value of 4 gives "N4". "INTEGER" gives integer format N0, and
            ' any other key gives N2.
            If dr("var_deckey") <> "-1" Then
                If DtCols.Columns.Contains(dr("var_deckey").ToString) Then
                    ArrIndex.Add(CType(dr("var_id"), Integer))
                    Arr.Add("N" & DtCols(0)(dr("var_deckey").ToString))
                Else
                    If dr("var_deckey").ToString = "INTEGER" Then
                        ArrIntIndex.Add(CType(dr("var_id"), Integer))
                        Arr1.Add("N0")
                    Else
                        ArrIndex.Add(CType(dr("var_id"), Integer))
                        Arr.Add("N2")
                    End If
                End If
            End If

            ' A display index of -1 keeps the column's natural position. Dc.Add throws
            ' ArgumentException if two rows share a var_id.
            If dr("int_displayindex") <> -1 Then
                Dc.Add((CType(dr("var_id"), Int32)), (CType(dr("int_displayindex"), Int32)))
            End If

            ' The int_currentcell value is kept in the column's Tag; the query turns NULL into -1.
            Dgv.Columns(dr("var_desc").ToString).Tag = dr("int_currentcell")
        Next

        Dgv.IsNumberDoubleIndex = ArrIndex.ToArray
        Dgv.IsNumberDoubleFormatIndex = Arr.ToArray

        Dgv.IsNumberIntegerIndex = ArrIntIndex.ToArray
        Dgv.IsNumberIntegerFormatIndex = Arr1.ToArray

        Dgv.ShowButtonIndex = ArrButtonIndex.ToArray
        Arrvisible.ForEach(Sub(v)
                               Dgv.Columns(v).Visible = False
                           End Sub)

        ArrReadOnly.ForEach(Sub(r)
                                Dgv.Columns(r).ReadOnly = True
                            End Sub)

        ' Display indexes are applied only after every column exists and every setting is done,
        ' because each index refers to a full set of columns.
        For Each KV As KeyValuePair(Of Integer, Integer) In Dc
            Dgv.Columns(KV.Key).DisplayIndex = KV.Value
        Next
    End Sub
#End Region

#Region "CONTROL / DATABASE CONTROL"
    ''' <summary>
    ''' Looks up columns by name; a name with no column gives Nothing and a NullReferenceException.
    ''' </summary>
    Public Sub GridCellReadOnly(b As Boolean, dgv As CustomDataGridView, ColumnName() As String)
        ColumnName.ToList.ForEach(Sub(c)
                                      dgv.Columns(c).ReadOnly = b
                                  End Sub)
    End Sub

    Public Sub ClearCtrl(ctrl() As Control, Optional Focused As Boolean = True)
        ctrl.ToList.ForEach(Sub(c)
                                ' Text boxes clear themselves (late-bound); a grid loses its rows, a
                                ' date picker goes back to now and any other control its text.
                                If TypeOf c Is TextBoxBase Then
                                    CType(c, Object).Clear()
                                ElseIf TypeOf c Is DataGridView Then
                                    CType(c, DataGridView).Rows.Clear()
                                ElseIf TypeOf c Is DateTimePicker Then
                                    CType(c, DateTimePicker).Value = Now
                                Else
                                    c.Text = ""
                                End If
                                ' Runs after the branches above, so a FastEdit control ends up
                                ' showing 0 rather than empty text.
                                If TypeOf c Is FastEdit Then
                                    CType(c, FastEdit).Text = 0

                                End If
                            End Sub)
        ' Focus goes to the first control only when Focused is set and at least one control was
        ' passed.
        If ctrl.Length > 0 And Focused Then ctrl(0).Focus()
    End Sub

    Public Sub EnableCtrl(b As Boolean, ParamArray Ctrl() As Control)
        Ctrl.ToList.ForEach(Sub(c)
                                c.Enabled = b
                            End Sub)
    End Sub

    ''' <summary>
    ''' Separate overload because menu items are not Controls and cannot go into the Control array.
    ''' </summary>
    Public Sub EnableCtrl(b As Boolean, ParamArray Ctrl() As ToolStripMenuItem)
        Ctrl.ToList.ForEach(Sub(c)
                                c.Enabled = b
                            End Sub)
    End Sub

    Public Sub VisibleCtrl(b As Boolean, ParamArray ctrl() As Control)
        ctrl.ToList.ForEach(Sub(c)
                                c.Visible = b
                            End Sub)
    End Sub

    ''' <summary>
    ''' Runs the procedure once for Keys and then splits the rows between the combos. Combo N gets
    ''' the second column of every row whose first column equals Param(N). For example, with two
    ''' combos and Param {"X", "Y"}, the first combo gets the "X" rows and the second the "Y" rows.
    ''' Param needs at least as many entries as Cmb.
    ''' </summary>
    Public Sub LoadSysType(Keys As String, Cmb() As ComboBox, ParamArray Param() As String)
        Dim DT As DataTable = GetProcedure("AME_PRO_SYS_TYPE", "P1", Keys).Tables(0)
        For N As Integer = 0 To Cmb.Length - 1
            Cmb(N).Items.Clear()
            DT.Rows.Cast(Of DataRow).Where(Function(c) c(0) = Param(N)).ToList.ForEach(Sub(d)
                                                                                           Cmb(N).Items.Add(d(1))
                                                                                       End Sub)
        Next
    End Sub

    ''' <summary>
    ''' Field is both the selected column and the sort order, so items appear sorted by that field;
    ''' earlier items are cleared first.
    ''' </summary>
    Public Sub FillCombobox(Cmb As ComboBox, TableName As String, Field As String, Cond() As Object)
        Dim DT As DataTable = GetTable(TableName, Field, Field, Cond, Nothing, Nothing)
        Cmb.Items.Clear()
        DT.Rows.Cast(Of DataRow).ToList.ForEach(Sub(d)
                                                    Cmb.Items.Add(d(0))
                                                End Sub)
    End Sub

#End Region

#Region "VALIDATION"
    ''' <summary>
    ''' SelectedIndex is -1 when nothing is chosen, including text typed into the box that matches
    ''' no item; the warning then names Msg and focus returns to the combo.
    ''' </summary>
    Public Function InvalidComboBox(Cmb As ComboBox, Msg As String()) As Boolean
        If Cmb.SelectedIndex < 0 Then
            Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INVALID, Msg)
            Cmb.Focus()
            Return True
        End If
        Return False
    End Function

    Public Function InvalidLineNumber(Dgv As CustomDataGridView, Operators As MyOperator) As Boolean
        ' Only visible rows are counted, not the new-row placeholder.
        Dim RowCount As Integer = Dgv.Rows.Cast(Of DataGridViewRow).Where(Function(c) c.Visible = True And Not c.IsNewRow).Count
        ' EqualZero fails on zero rows, and BigThanOne fails unless there is exactly one row. Any
        ' other operator always passes. True means the check failed.
        Select Case Operators
            Case MyOperator.EqualZero
                If RowCount = 0 Then
                    Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_BLANK, {"Line Number"})
                    Dgv.Focus()
                    Dgv.Select()
                    Return True
                End If
            Case MyOperator.BigThanOne
                If Not RowCount = 1 Then
                    Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_BLANK, {"Line Number"})
                    Dgv.Focus()
                    Dgv.Select()
                    Return True
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' True only when AME_FUN_SYS_USED returns 1 for the given pair; any other result lets the
    ''' caller go on.
    ''' </summary>
    Public Function SysInUsed(P1 As String, P2 As String) As Boolean
        If GetFunction("AME_FUN_SYS_USED", "P1", P1, "P2", P2) = 1 Then
            Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INUSE)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Fails when no row of TableName matches Cond. The text is selected so the user can retype it
    ''' at once.
    ''' </summary>
    Public Function InvalidTextBoxDatabase(Txt As TextBox, Msg As String(), TableName As String, Field As String, Cond() As Object)
        Dim DT As DataTable = GetTable(TableName, Field, Nothing, Cond, Nothing, Nothing)
        If DT.Rows.Count = 0 Then
            Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INVALID, Msg)
            Txt.Focus()
            Txt.SelectAll()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when the CLASS config row is set to TRUE or when P1 is not empty. The query runs even
    ''' when P1 alone would decide the result.
    ''' </summary>
    Public Function SysClass(P1 As String) As Boolean
        Dim DT As DataTable = GetTable("ame_sys_config", "var_id", Nothing, {"var_id", "=", "CLASS", "AND", "var_name", "=", "TRUE"}, Nothing, Nothing)
        If DT.Rows.Count > 0 Or P1 <> "" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True only when a STOCK_NEGATIVE row with var_name FALSE exists; no row or any other value
    ''' gives False.
    ''' </summary>
    Public Function SysNegative() As Boolean
        Dim DT As DataTable = GetTable("ame_sys_config", "var_id", Nothing, {"var_id", "=", "STOCK_NEGATIVE", "AND", "var_name", "=", "FALSE"}, Nothing, Nothing)
        If DT.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' CType throws if the function's result cannot be turned into a Date.
    ''' </summary>
    Public Function SysDueDate(P1 As String, P2 As Date) As Date
        Return CType(GetFunction("AME_FUN_DUE_DATE", "P1", P1, "P2", P2), Date)
    End Function

    ''' <summary>
    ''' Any non-empty text from AME_FUN_ITEM_NEG is shown as is and counts as a failure.
    ''' </summary>
    Public Function SysNegativeMsg(P1 As String, P2 As String, P3 As String) As Boolean
        Dim Msg As String = GetFunction("AME_FUN_ITEM_NEG", "P1", P1, "P2", P2, "P3", P3)
        If Msg <> "" Then
            MsgBox(Msg, MsgBoxStyle.Exclamation, AppMsg)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only the year and month of P3 are checked against locked rows, so every day of a locked
    ''' month is refused. P1 and P2 are used only in the warning text.
    ''' </summary>
    Public Function SysLockPeriod(P1 As String, P2 As String, P3 As Date) As Boolean
        Dim DT As DataTable = GetTable("ame_sys_lock T1", "T1.var_id", Nothing, {"T1.int_year", "=", Year(P3), "AND", "T1.int_month", "=", Month(P3), "AND", "tin_lock", "=", 1}, Nothing, Nothing)
        If DT.Rows.Count > 0 Then
            Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_LOCK_PERIOD, {P1, P2, P3.ToString("dd-MMM-yyyy")})
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "FORM AND MDI WINDOW"
    ''' <summary>
    ''' Matches on the runtime type name and the Tag. Concatenating with "" turns a Nothing Tag into
    ''' "", so passing "" finds untagged forms. Returns Nothing when nothing matches.
    ''' </summary>
    Public Function GetChild(FrmName As String, Tag As String) As Form
        Return F.MdiChildren.Cast(Of Form).ToList.Where(Function(x) x.GetType().Name() = FrmName And x.Tag & "" = Tag).FirstOrDefault
    End Function
    Public Sub MdiForm(IP As String, Port As String, ComName As String)
        F = New SYS_MAIN(IP, Port)
        F.Text = ComName & " - Mimetix AME"
        F.Show()
    End Sub
    Public Sub MyIcon(P1 As Form)
        ' The icon is loaded from a path relative to the executable folder; constructing the Icon
        ' throws if the file is not there.
        P1.Icon = New Icon(Application.StartupPath & "\File\IMG\Icon.Ico")
    End Sub
    ''' <summary>
    ''' Removing a page does not dispose it, so the same pages can be put back later with
    ''' TabPage_Add.
    ''' </summary>
    Public Sub TabPage_Remove(Tab As TabControl, TabPages As TabPage())
        TabPages.ToList.ForEach(Sub(x)
                                    Tab.TabPages.Remove(x)
                                End Sub)
    End Sub
    ''' <summary>
    ''' Pages are appended after any existing ones, in array order.
    ''' </summary>
    Public Sub TabPage_Add(Tab As TabControl, TabPages As TabPage())
        TabPages.ToList.ForEach(Sub(x)
                                    Tab.TabPages.Add(x)
                                End Sub)
    End Sub
#End Region

End Module
