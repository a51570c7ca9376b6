''' <summary>
''' Tests the POST batch screen, which lists documents of one type and status and then posts,
''' reposts or reverses the ticked ones. The constructor clears only the test rows (ids starting T-,
''' journals from 900 up) and the period locks the tests add, then sets stock item T-ITEM to 2 on
''' hand. Doc and Journal insert an Open document or a two-line journal, Screen opens a filtered
''' list with the chosen rows ticked, and Status reads the result back. Each test answers the
''' confirmations and messages it expects before calling Click_Action.
''' </summary>
Public Class PostTests
    Implements IDisposable

    Public Sub New()
        UID = "ADMIN"
        ' Test rows are marked by ids starting T-, so only those are cleared and other data in the
        ' shared tables is kept.
        For Each t In {"ame_ap_in", "ame_ap_py", "ame_ar_in", "ame_ar_cn", "ame_cb_car", "ame_ic_ia", "pos_card_tran"}
            Sql("DELETE FROM " & t & " WHERE var_id LIKE 'T-%'")
        Next
        ' Journals from 900 up belong to these tests; the year's locks are cleared so that a lock
        ' left by an earlier run cannot block posting.
        Sql("DELETE FROM ame_gl_je WHERE int_jid >= 900") : Sql("DELETE FROM ame_gl_je_det WHERE int_jid >= 900")
        Sql("DELETE FROM ame_doc_det WHERE var_id LIKE 'T-%'") : Sql("DELETE FROM ame_sys_lock WHERE int_year = 2025")
        ' T-ITEM starts with 2 on hand, the base for every stock check below.
        Sql("REPLACE INTO ame_mt_ite (var_id, var_name, dou_qoh) VALUES ('T-ITEM', 'Test item', 2)")
        MdiForm("", "", "Post Test")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        F.Close()
    End Sub

    Private Sub Doc(Table As String, Id As String, Optional Status As String = "Open", Optional Ref As String = Nothing)
        ' Every document gets the same date, amount 10 and vendor V1; POS card transactions keep
        ' their date in datt_date instead of dat_date.
        Sql("INSERT INTO " & Table & " (var_id, " & If(Table = "pos_card_tran", "datt_date", "dat_date") & ", var_type, var_ven_cus, var_ref, var_cur, dou_amt, var_status) " &
            "VALUES (@p0, '2025-06-10', 'Purchase Inventory', 'V1', @p1, 'USD', 10, @p2)", Id, Ref, Status)
    End Sub

    Private Sub Journal(Id As Integer, Acc As String, Credit As Double)
        Sql("INSERT INTO ame_gl_je (int_jid, var_modid, var_desc, var_status, dat_date) VALUES (@p0, 'GL-JE', 'Test', 'Open', '2025-06-10')", Id)
        ' The debit on Acc is 10 and the credit on 4000 is stored as -Credit, so a Credit of 10
        ' balances and 8 leaves 2 over.
        Sql("INSERT INTO ame_gl_je_det (int_jid, int_line, var_accid, dou_amt) VALUES (@p0, 1, @p1, 10), (@p0, 2, '4000', @p2)", Id, Acc, -Credit)
    End Sub

    ' POST listing type and status, with the given entries ticked
    Private Function Screen(Type As String, Status As String, ParamArray Tick() As String) As POST
        Dim frm As New POST With {.MdiParent = F}
        frm.Show()
        frm.C_TYPE.SelectedItem = Type
        frm.C_STATUS.SelectedItem = Status
        ' Type and status filter the list and All lifts the date range; LoadSysPost then reloads
        ' the grid with those filters.
        frm.C_RANGE.SelectedItem = "All"
        frm.LoadSysPost()
        For Each r As DataGridViewRow In frm.DGV.Rows
            ' Column 0 holds the tick; rows are matched by the text of their Entry No.
            If Tick.Contains(r.Cells("Entry No").Value.ToString) Then r.Cells(0).Value = True
        Next
        Return frm
    End Function

    Private Function Status(Table As String, Id As String) As String
        ' Journals are keyed by int_jid and every other table by var_id.
        Return GetTable(Table, "var_status", Nothing, {If(Table = "ame_gl_je", "int_jid", "var_id"), "=", Id})(0)(0)
    End Function

    <Fact>
    Public Sub ListShowsTheRowsOfTypeAndStatus()
        Doc("ame_ap_in", "T-1") : Doc("ame_ap_in", "T-2", "Posted")
        Dim frm = Screen("AP-IN", "Open")
        Dim ids = frm.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Entry No").Value.ToString).ToList
        Assert.Contains("T-1", ids)
        Assert.DoesNotContain("T-2", ids)
        Assert.Equal(GetType(Boolean), frm.DGV.Columns(0).ValueType)
        ' the Reminders count takes the Open documents of the listed types only
        Dim Reminders = Function() GetProcedure("AME_PRO_ALERT_REM", "P1", UID).Tables(0)(0)(0)
        Dim Before = Reminders()
        Doc("ame_cb_car", "T-3")
        Assert.Equal(Before, Reminders())
        ' LoadSysPostSearch fills the search fields for a type; searching Entry No for T-2 among
        ' Posted rows then leaves just that row.
        frm.LoadSysPostSearch("AP-IN")
        Assert.Equal({"All", "Entry No", "Date", "Status"}, frm.C_SEARCH.Items.Cast(Of String).Take(4).ToArray)
        frm.C_SEARCH.SelectedItem = "Entry No"
        frm.Controls.Find("T_SEARCH", True)(0).Text = "T-2"
        frm.C_STATUS.SelectedItem = "Posted"
        frm.LoadSysPost()
        Assert.Equal(1, frm.DGV.Rows.Count)
    End Sub

    <Theory>
    <InlineData("AP-IN", "ame_ap_in", "T-1")>
    <InlineData("IC-IA", "ame_ic_ia", "T-1")>
    <InlineData("GL-JE", "ame_gl_je", "901")>
    Public Sub PostRepostAndDeletePostedChangeTheStatus(Type As String, Table As String, Id As String)
        If Type = "GL-JE" Then Journal(901, "1000", 10) Else Doc(Table, Id)
        ' A stock line of 3 T-ITEM is added under this type and id T-1: posting AP-IN or IC-IA
        ' raises on hand from 2 to 5, while journal 901 has no such line and leaves it at 2.
        Sql("INSERT INTO ame_doc_det VALUES (@p0, 'T-1', 1, 'T-ITEM', 3)", Type)
        Answer(DialogResult.OK)
        Screen(Type, "Open", Id).Click_Action(POST.Action.POST)
        Assert.Equal("Posted", Status(Table, Id))
        Assert.Equal(If(Type = "GL-JE", 2.0, 5.0), GetTable("ame_mt_ite", "dou_qoh", Nothing, {"var_id", "=", "T-ITEM"})(0)(0))
        ' var_post is set to X so the assertion shows that Repost wrote the user again.
        Sql("UPDATE " & Table & " SET var_post = 'X' WHERE " & If(Type = "GL-JE", "int_jid", "var_id") & " = @p0", Id)
        Answer(DialogResult.OK)
        Screen(Type, "Posted", Id).Click_Action(POST.Action.REPOST)
        Assert.Equal("ADMIN", GetTable(Table, "var_post", Nothing, {If(Type = "GL-JE", "int_jid", "var_id"), "=", Id})(0)(0))
        ' No at the confirmation leaves the entry Posted; Yes then reverses it to Open and brings
        ' stock back to 2.
        Answer(DialogResult.No)
        Screen(Type, "Posted", Id).Click_Action(POST.Action.DELETE)
        Assert.Equal("Posted", Status(Table, Id))
        Answer(DialogResult.Yes, DialogResult.OK)
        Screen(Type, "Posted", Id).Click_Action(POST.Action.DELETE)
        Assert.Equal("Open", Status(Table, Id))
        Assert.Equal(2.0, GetTable("ame_mt_ite", "dou_qoh", Nothing, {"var_id", "=", "T-ITEM"})(0)(0))
    End Sub

    <Fact>
    Public Sub StopsEndTheBatchWithTheirMessage()
        ' a locked period: the row before it is posted, the rows after it are not tried
        Doc("ame_ap_in", "T-1") : Sql("UPDATE ame_ap_in SET dat_date = '2025-05-10' WHERE var_id = 'T-1'")
        ' T-1 is dated a month earlier than T-2 and T-3, so only those two fall in the locked
        ' month.
        Doc("ame_ap_in", "T-2") : Doc("ame_ap_in", "T-3")
        Sql("INSERT INTO ame_sys_lock VALUES ('2025-06', 2025, 6, 1)")
        Dim frm = Screen("AP-IN", "Open", "T-1", "T-2", "T-3")
        ' Sorting by Entry No puts T-1 first, so the batch posts it and then stops at T-2.
        frm.DGV.Sort(frm.DGV.Columns("Entry No"), System.ComponentModel.ListSortDirection.Ascending)
        Answer(DialogResult.OK)
        frm.Click_Action(POST.Action.POST)
        Assert.Contains("period of 10-Jun-2025 is locked", Seen(0))
        Assert.Equal({"Posted", "Open", "Open"}, {Status("ame_ap_in", "T-1"), Status("ame_ap_in", "T-2"), Status("ame_ap_in", "T-3")})
        Sql("DELETE FROM ame_sys_lock WHERE int_year = 2025")

        ' stock that would go below zero
        Doc("ame_ar_in", "T-4")
        ' A quantity of -5 against 2 on hand would leave -3, so posting is refused and the invoice
        ' stays Open.
        Sql("INSERT INTO ame_doc_det VALUES ('AR-IN', 'T-4', 1, 'T-ITEM', -5)")
        Answer(DialogResult.OK)
        Screen("AR-IN", "Open", "T-4").Click_Action(POST.Action.POST)
        Assert.Contains("T-ITEM Test item: on hand 2, after -3", Seen(0))
        Assert.Equal("Open", Status("ame_ar_in", "T-4"))

        ' a posted invoice that a payment applies to
        Doc("ame_ap_py", "T-5", "Open", "T-1")
        ' Yes confirms the reversal, and the message that follows names payment AP-PY T-5, whose
        ' reference is T-1; the invoice stays Posted.
        Answer(DialogResult.Yes, DialogResult.OK)
        Screen("AP-IN", "Posted", "T-1").Click_Action(POST.Action.DELETE)
        Assert.Contains("AP-PY T-5", Seen(1))
        Assert.Equal("Posted", Status("ame_ap_in", "T-1"))

        ' a credit note whose reversal would take stock below zero: the one before it is reversed and the list reloads
        Doc("ame_ar_cn", "T-6", "Posted") : Doc("ame_ar_cn", "T-7", "Posted")
        Sql("UPDATE ame_ar_cn SET var_type = 'General Item Sale' WHERE var_id LIKE 'T-%'")
        ' With 2 on hand, reversing T-6 takes 1 and leaves 1, while T-7's 5 would leave -4, so T-7
        ' stops the batch.
        Sql("INSERT INTO ame_doc_det VALUES ('AR-CN', 'T-6', 1, 'T-ITEM', 1), ('AR-CN', 'T-7', 1, 'T-ITEM', 5)")
        frm = Screen("AR-CN", "Posted", "T-6", "T-7")
        frm.DGV.Sort(frm.DGV.Columns("Entry No"), System.ComponentModel.ListSortDirection.Ascending)
        Answer(DialogResult.Yes, DialogResult.OK)
        frm.Click_Action(POST.Action.DELETE)
        Assert.Equal({"Open", "Posted"}, {Status("ame_ar_cn", "T-6"), Status("ame_ar_cn", "T-7")})
        ' After the stop the list reloads Posted rows only, so T-6 has left it and T-7 remains.
        Assert.Equal({"T-7"}, frm.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("Entry No").Value).Where(Function(x) x Like "T-*").ToArray)
    End Sub

    <Fact>
    Public Sub OpenShowsTheEntryAndAnActionRefreshesIt()
        Doc("pos_card_tran", "T-1", "Posted") : Doc("pos_card_tran", "T-2", "Posted")
        Dim frm = Screen("POS-CARD-TRAN", "Posted", "T-1")
        ' The current cell, not the tick, decides what Open shows: T-2, while T-1 is the ticked
        ' row.
        frm.DGV.CurrentCell = frm.DGV.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("Entry No").Value = "T-2").Cells(1)
        frm.Click_Open()
        Dim child = GetChild("POS_CARD_TRAN", "POS_CARD_TRAN")
        Assert.Equal("POS-CARD-TRAN - T-2", child.Text)
        Answer(DialogResult.OK)
        ' Reposting the ticked T-1 moves the open child screen to T-1.
        frm.Click_Action(POST.Action.REPOST)
        Assert.Equal("POS-CARD-TRAN - T-1", child.Text)
    End Sub

    <Fact>
    Public Sub ValidJournalRefusesABadAccountAndAnUnbalancedEntry()
        Journal(902, "NOPE", 10) : Journal(903, "1000", 8) : Journal(904, "1000", 10)
        Dim frm As New POST
        Answer(DialogResult.OK)
        ' MyValidJournal returns True when it refuses a journal, after showing why; 904 balances
        ' 10 against -10 and passes.
        Assert.True(frm.MyValidJournal("902"))
        Assert.Contains("Invalid Account", Seen(0))
        Answer(DialogResult.OK)
        Assert.True(frm.MyValidJournal("903"))
        Assert.Contains("not in balance", Seen(0))
        Assert.False(frm.MyValidJournal("904"))
    End Sub
End Class
