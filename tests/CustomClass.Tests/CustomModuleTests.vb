Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms

Public Class CustomModuleTests
    ''' <summary>
    ''' xUnit makes a new instance per test, so each test starts as ADMIN with an empty ame_test,
    ''' which is created on first use.
    ''' </summary>
    Public Sub New()
        UID = "ADMIN"
        Sql("CREATE TABLE IF NOT EXISTS ame_test (var_id VARCHAR(10) PRIMARY KEY, var_name VARCHAR(50), dou_amt DOUBLE)")
        Sql("DELETE FROM ame_test")
    End Sub

    <Fact>
    Public Sub TableCallsBuildTheirConditions()
        InsertTable("ame_test", "var_id", "a", "var_name", "Apple", "dou_amt", 10)
        InsertTable("ame_test", "var_id", "b", "var_name", "Banana", "dou_amt", 20)
        InsertTable("ame_test", "var_id", "c", "var_name", "Cherry", "dou_amt", 30)
        ' Conditions are flat arrays of column, operator and value triples, joined by AND.
        Assert.Equal(1, GetTable("ame_test", "var_id", Nothing, {"var_name", "=", "Banana", "AND", "dou_amt", ">", 15}).Rows.Count)
        ' An IN value is an Object array; the third argument orders by var_id, giving a then c.
        Dim dt = GetTable("ame_test", "var_id", "var_id", {"dou_amt", ">", 0, "AND", "var_id", "IN", New Object() {"a", "c"}})
        Assert.Equal({"a", "c"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray)
        Assert.Equal(0, GetTable("ame_test", "var_id", Nothing, {"var_id", "IN", New Object() {}}).Rows.Count)
        ' An empty IN list matches nothing and an empty NOT IN list everything, in any place.
        Assert.Equal(0, GetTable("ame_test", "var_id", Nothing, {"dou_amt", ">", 0, "AND", "var_id", "IN", New Object() {}}).Rows.Count)
        Assert.Equal(3, GetTable("ame_test", "var_id", Nothing, {"var_id", "NOT IN", New Object() {}}).Rows.Count)

        ' A * before the column adds to the stored value and a - subtracts from it: a goes 10 + 5
        ' = 15, and b goes 20 - 4 = 16.
        UpdateTable("ame_test", {"var_id", "=", "a"}, "var_name", "Apricot", "*dou_amt", 5)
        UpdateTable("ame_test", {"var_id", "=", "b", "AND", "var_name", "=", "Banana"}, "-dou_amt", 4)
        dt = GetTable("ame_test", "var_name, dou_amt", "var_id", Nothing)
        Assert.Equal("Apricot", dt(0)(0))
        Assert.Equal(15.0, dt(0)(1))
        Assert.Equal(16.0, dt(1)(1))

        DeleteTable("ame_test", "var_id", "IN", New Object() {"a", "b"})
        Assert.Equal(1, GetTable("ame_test", "var_id", Nothing, Nothing).Rows.Count)
        ' The empty IN list makes the whole condition match nothing, so c stays.
        DeleteTable("ame_test", "dou_amt", ">", 0, "AND", "var_id", "IN", New Object() {})
        Assert.Equal(1, GetTable("ame_test", "var_id", Nothing, Nothing).Rows.Count)
        ' With no conditions every row is updated or deleted; a table name may hold an uppercase L.
        UpdateTable("ame_test", New Object() {}, "var_name", "All")
        Assert.Equal("All", GetTable("ame_test", "var_name", Nothing, Nothing)(0)(0))
        Sql("CREATE TABLE IF NOT EXISTS ame_test_L (var_id VARCHAR(10))") : Sql("INSERT INTO ame_test_L VALUES ('a'), ('b')")
        ' ame_test_L starts with a and b; the condition removes a, and no condition removes the
        ' rest.
        DeleteTable("ame_test_L", "var_id", "=", "a")
        Assert.Equal(1, GetTable("ame_test_L", "var_id", Nothing, Nothing).Rows.Count)
        DeleteTable("ame_test_L")
        Assert.Equal(0, GetTable("ame_test_L", "var_id", Nothing, Nothing).Rows.Count)
    End Sub

    <Fact>
    Public Sub ProceduresAndFunctionsRun()
        Sql("DROP PROCEDURE IF EXISTS ame_test_ins")
        Sql("CREATE PROCEDURE ame_test_ins(IN P1 VARCHAR(10), IN P2 DOUBLE) INSERT INTO ame_test VALUES (P1, 'proc', P2)")
        ' ExecuteProcedue takes the procedure, then pairs of parameter name and value.
        ExecuteProcedue("ame_test_ins", "P1", "p", "P2", 7.5)
        Assert.Equal(7.5, GetTable("ame_test", "dou_amt", Nothing, {"var_id", "=", "p"})(0)(0))
        Dim ds = GetProcedure("AME_PRO_SYS_TYPE", "P1", "POST")
        ' GetProcedure returns a DataSet; the code and text pair is looked for in its first table.
        Assert.Contains(ds.Tables(0).Rows.Cast(Of DataRow), Function(r) r(0) = "POST_ST" And r(1) = "Posted")
        Sql("REPLACE INTO ame_mt_term VALUES ('N30', 'Net 30', 30)")
        ' Adding the 30 days of N30 to the first day of a 31-day month gives its last day.
        Assert.Equal(New Date(2026, 1, 31), CDate(GetFunction("AME_FUN_DUE_DATE", "P1", "N30", "P2", New Date(2026, 1, 1))))
    End Sub

    <Fact>
    Public Sub NavigationLandsOnRows()
        For Each id In {"a", "b", "c", "d"}
            InsertTable("ame_test", "var_id", id, "var_name", id.ToUpper, "dou_amt", 1)
        Next
        Dim t1 As New TextBox, t2 As New TextBox
        Dim Ctr As Control() = {t1, t2}
        ' Each move fills the controls in column order, id then name, and keeps its place in
        ' ARR_INDEX under the given offset.
        MOVE_F("ame_test", "var_id, var_name", "var_id", OFFSET.MT_ITE, Ctr)
        Assert.Equal("a", t1.Text)
        MOVE_N("ame_test", "var_id, var_name", "var_id", OFFSET.MT_ITE, Ctr)
        Assert.Equal("b", t1.Text)
        MOVE_L("ame_test", "var_id, var_name", "var_id", OFFSET.MT_ITE, Ctr)
        Assert.Equal("d", t1.Text)
        MOVE_N("ame_test", "var_id, var_name", "var_id", OFFSET.MT_ITE, Ctr)
        Assert.Equal("d", t1.Text)
        ' Previous from d lands on c, whose name C fills the second box.
        MOVE_P("ame_test", "var_id, var_name", "var_id", OFFSET.MT_ITE, Ctr)
        Assert.Equal("C", t2.Text)
        ARR_INDEX(OFFSET.MT_ITE) = INDEX_NUM("ame_test", "b", "")
        ' With the stored place set from INDEX_NUM for b, next lands on b itself rather than on
        ' the row after it.
        MOVE_N("ame_test", "var_id, var_name", "var_id", OFFSET.MT_ITE, Ctr)
        Assert.Equal("b", t1.Text)
    End Sub

    <Fact>
    Public Sub LoadingMessageFillsParamsAndAsksYesNo()
        ' Queued answers go to the questions in turn, so Yes gives True and No gives False.
        Answer(DialogResult.Yes, DialogResult.No)
        ' The strings after the key fill the message's placeholders in order, as the texts checked
        ' below show.
        Assert.True(Loading_Message(MSG_TYPE.QUE, MSG_KEY.WAR_LOCK_PERIOD, "journal entry", "7", "01-Mar-2026"))
        Assert.False(Loading_Message(MSG_TYPE.QUE, MSG_KEY.QUE_DEL, "journal entry", "7"))
        Assert.Contains("The journal entry 7 cannot be changed: the period of 01-Mar-2026 is locked.", Seen(0))
        Assert.Contains("delete the journal entry 7?", Seen(1))
    End Sub

    <Fact>
    Public Sub PermissionFollowsRoles()
        Sql("REPLACE INTO ame_sys_role VALUES (9, 'Clerk', 0)")
        Sql("REPLACE INTO ame_user_role VALUES (9, 'CLERK')")
        Sql("REPLACE INTO ame_user_per_frm (int_id, var_modid, tin_per1, tin_per2) VALUES (9, 'GL_JE', 1, 0)")
        Assert.False(MyPermission(FrmRep.FRM, Permission.ADD, "GL_JE"))
        UID = "CLERK"
        ' False passes without a message; True comes after a message that names the action, as
        ' Seen shows for ADD.
        Assert.False(MyPermission(FrmRep.FRM, Permission.VIEW, "GL_JE"))
        Answer(DialogResult.OK)
        Assert.True(MyPermission(FrmRep.FRM, Permission.ADD, "GL_JE"))
        Assert.Contains("'ADD'", Seen(0))
        Answer(DialogResult.OK)
        ' A report with no row for the role also gives True after a message.
        Assert.True(MyPermission(FrmRep.REP, Permission.VIEW, "RPT_JE"))
    End Sub

    <Fact>
    Public Sub LockedPeriodRefuses()
        ' This locks the period of the first date checked; the next month has no lock and gives
        ' False.
        Sql("REPLACE INTO ame_sys_lock VALUES ('2026-03', 2026, 3, 1)")
        Answer(DialogResult.OK)
        Assert.True(SysLockPeriod("journal entry", "7", New Date(2026, 3, 15)))
        Assert.False(SysLockPeriod("journal entry", "7", New Date(2026, 4, 15)))
    End Sub

    <Fact>
    Public Sub OptionalFieldsRoundTrip()
        Sql("DELETE FROM ame_mt_of") : Sql("DELETE FROM ame_mt_of_value") : Sql("DELETE FROM ame_mt_of_list")
        ' Of the four MT_ITE fields, only Color has 1 in the sixth column, and it is the one
        ' reported as required.
        Sql("INSERT INTO ame_mt_of VALUES (1, 'MT_ITE', 'Color', 'TEXT', '', 1, 1), (2, 'MT_ITE', 'Weight', 'NUMBER', '', 0, 2), " &
            "(3, 'MT_ITE', 'Made', 'DATE', '', 0, 3), (4, 'MT_ITE', 'Size', 'PARENT LIST', '', 0, 4)")
        Sql("INSERT INTO ame_mt_of_list (int_ofid, var_value, var_name) VALUES (4, 'L', 'Large')")
        Dim tab As New TabControl, TP As New TabPage
        tab.TabPages.Add(TP)
        LoadOptionField(TP, FIELD_FORM.MT_ITE)
        Dim FP As FlowLayoutPanel = TP.Controls("FP")
        Assert.Equal(4, FP.Controls.Count)

        Answer(DialogResult.OK)
        ' With Color empty, the check gives True and names it in a message.
        Assert.True(CheckRequireOptionField(TP, FIELD_FORM.MT_ITE))
        Assert.Contains("Color", Seen(0))
        FindOptionFieldControl(TP, 1).Text = "Red"
        FindOptionFieldControl(TP, 2).Text = "1,250.5"
        CType(FindOptionFieldControl(TP, 3), DateTimePicker).Value = New Date(2026, 2, 3)
        ' The list field stores L; its name Large is filled in on load.
        FindOptionFieldControl(TP, 4).Text = "L"
        Assert.False(CheckRequireOptionField(TP, FIELD_FORM.MT_ITE))
        SaveOptionField(TP, FIELD_FORM.MT_ITE, "ITEM1")

        ClearValueOptionalField(TP)
        Assert.Equal("", FindOptionFieldValue(TP, 1, "TEXT"))
        LoadOptionFieldValue(TP, FIELD_FORM.MT_ITE, "ITEM1")
        Assert.Equal("Red", FindOptionFieldValue(TP, 1, "TEXT"))
        Assert.Equal("1,250.5", FindOptionFieldValue(TP, 2, "NUMBER"))
        Assert.Equal("03-Feb-2026", FindOptionFieldValue(TP, 3, "DATE"))
        ' Field 4's panel is named P_4, and column 4 of its TBL shows the list name.
        Assert.Equal("Large", CType(FP.Controls("P_4").Controls("TBL"), TableLayoutPanel).GetControlFromPosition(4, 0).Text)

        DeleteOptionFieldValue(FIELD_FORM.MT_ITE, "ITEM1")
        ' Only ITEM1 was stored, so deleting its values leaves the table empty.
        Assert.Equal(0, GetTable("ame_mt_of_value", "int_id", Nothing, Nothing).Rows.Count)
    End Sub

    <Fact>
    Public Sub OptionalFieldsKeepAfternoonTimesAndTheStoredValuesWhenASaveFails()
        Sql("DELETE FROM ame_mt_of") : Sql("DELETE FROM ame_mt_of_value")
        Sql("INSERT INTO ame_mt_of VALUES (1, 'MT_ITE', 'Note', 'TEXT', '', 0, 1), (2, 'MT_ITE', 'Seen', 'DATE TIME', '', 0, 2), (3, 'MT_ITE', 'At', 'TIME', '', 0, 3)")
        Dim tab As New TabControl, TP As New TabPage
        tab.TabPages.Add(TP)
        LoadOptionField(TP, FIELD_FORM.MT_ITE)
        FindOptionFieldControl(TP, 1).Text = "Short"
        ' The value 14:30 checks that the 24-hour time is kept rather than turned into a morning
        ' hour.
        CType(FindOptionFieldControl(TP, 2), DateTimePicker).Value = New Date(2026, 2, 3, 14, 30, 0)
        CType(FindOptionFieldControl(TP, 3), DateTimePicker).Value = New Date(2026, 2, 3, 14, 30, 0)
        Assert.Equal("03-Feb-2026 14:30:00", FindOptionFieldValue(TP, 2, "DATE TIME"))
        Assert.Equal("14:30:00", FindOptionFieldValue(TP, 3, "TIME"))
        SaveOptionField(TP, FIELD_FORM.MT_ITE, "ITEM1")
        ' The OK answer is queued but Seen stays empty, so loading shows no message.
        ClearValueOptionalField(TP) : Answer(DialogResult.OK)
        LoadOptionFieldValue(TP, FIELD_FORM.MT_ITE, "ITEM1")
        Assert.Empty(Seen)
        Assert.Equal("14:30:00", FindOptionFieldValue(TP, 3, "TIME"))
        ' A note longer than its column fails the write; the values saved before stay.
        FindOptionFieldControl(TP, 1).Text = New String("x"c, 300)
        Answer(DialogResult.OK)
        SaveOptionField(TP, FIELD_FORM.MT_ITE, "ITEM1")
        ' The three values saved earlier are still stored, one per field.
        Assert.Equal(3, GetTable("ame_mt_of_value", "int_id", Nothing, {"var_num", "=", "ITEM1"}).Rows.Count)
    End Sub

    <Fact>
    Public Sub AddParameterFillsReport()
        Dim path = IO.Path.GetTempFileName()
        ' The report file has a QUERY line using @key and a PARAMETER line naming key.
        IO.File.WriteAllLines(path, {"QUERY=SELECT var_msg FROM ame_sys_msg WHERE var_keyword = @key", "PARAMETER=key"})
        Dim viewer As New CrystalReportViewer
        ' The list value fills @key, and the query's first cell shows in the viewer's grid.
        AddParameter(viewer, New ReportDocument, path, New ArrayList From {"WAR_BLANK"}, {"key"})
        Assert.Equal("param1 cannot be blank.", viewer.Grid.Rows(0).Cells(0).Value)
        Assert.Throws(Of Exception)(Sub() AddParameter(viewer, New ReportDocument, path, New ArrayList, {"key"}))
    End Sub

    <Fact>
    Public Sub NumberHelpers()
        ' Two decimals by default; a negative count rounds left of the point, with -1 giving tens,
        ' so 1234.567 becomes 1230.
        Assert.Equal(1234.57, ToDouble(1234.567))
        Assert.Equal(1230.0, ToDouble(1234.567, -1))
        ' Text that is no number gives 0, here and in the format and integer helpers below.
        Assert.Equal(0.0, ToDouble("abc"))
        ' RoundUp goes up at the last kept digit, so 1.231 gives 1.24 and 1231 at -1 gives 1240;
        ' RoundDown moves toward lower values, so -1.231 gives -1.24.
        Assert.Equal(1.24, ToDoubleRoundUp(1.231))
        Assert.Equal(1240.0, ToDoubleRoundUp(1231, -1))
        Assert.Equal(-1.24, ToDoubleRoundDown(-1.231))
        ' A value already at the decimals comes back unchanged.
        Assert.Equal({1.1, 1.15, 4.35}, {ToDoubleRoundUp(1.1), ToDoubleRoundDown(1.15), ToDoubleRoundDown(4.35)})
        Assert.Equal("1,234.50", ToDoubleFormat(1234.5))
        Assert.Equal("0", ToDoubleFormat("x", -2))
        ' 2.5 gives 2, so a half does not round up here.
        Assert.Equal(2, ToInteger(2.5))
        Assert.Equal(0, ToInteger("x"))
        Dim s = "1,234.5x"
        ' ToDFNum reads the leading number and strips the commas from the variable passed in,
        ' leaving the x.
        Assert.Equal(1234.5, ToDFNum(s))
        Assert.Equal("1234.5x", s)
    End Sub
End Class
