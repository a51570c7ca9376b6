''' <summary>
''' Drives the GL_JE journal entry form directly against the database: each test starts from empty
''' ame_gl_je and ame_gl_je_det tables and one EUR rate of 1.2. Tests type lines through the grid
''' the way a user does, then check both the screen and the saved rows. Dialogs the form raises are
''' answered beforehand with Answer, and the messages they showed are read back through Seen. C,
''' Menu and Value look up controls, menu items and header fields, while Line and Entry build lines
''' on screen or rows in the tables. xUnit builds a new instance for each test, so the constructor
''' resets the data and Dispose closes the form after every test.
''' </summary>
Public Class GLJETests
    Implements IDisposable

    ''' <summary>
    ''' J is the form under test; it is shown in the constructor and closed in Dispose, so each test
    ''' works on a fresh screen.
    ''' </summary>
    Private ReadOnly J As New GL_JE
    Private ReadOnly G As CustomDataGridView

    Public Sub New()
        UID = "ADMIN"
        ' Both journal tables are emptied, so the first entry saved gets id 1, the id Value reads
        ' by default.
        Sql("DELETE FROM ame_gl_je") : Sql("DELETE FROM ame_gl_je_det")
        ' Every later rate is deleted and the base EUR rate is reset to 1.2, so 100 EUR converts
        ' to 120.00 whatever an earlier run of the rate dialog saved.
        Sql("DELETE FROM ame_mt_exc_rat WHERE dat_date > '2000-01-01'")
        Sql("REPLACE INTO ame_mt_exc_rat VALUES ('EUR', 'GL', '2000-01-01', 1.2)")
        J.Show() : Pump(100)
        ' In G, column 0 is the account, 1 its name, 3 DR or CR, 4 the class, 5 and 6 the debit
        ' and credit, 7 the description, and 9 and 10 the converted debit and credit.
        G = C(Of CustomDataGridView)("DGV")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        J.Close()
    End Sub

    Private Function C(Of T As Control)(Name As String) As T
        ' Nested controls are searched too; a name that is not found leaves an empty array, and
        ' the (0) index then throws instead of returning Nothing.
        Return J.Controls.Find(Name, True)(0)
    End Function

    Private Function Menu(Name As String) As ToolStripMenuItem
        ' Only top-level items and the items one level below them are searched, so a deeper item
        ' is not found and First throws.
        Return J.MAIN.Items.Cast(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.Cast(Of ToolStripMenuItem).Append(m)).First(Function(m) m.Name = Name)
    End Function

    Private Function Value(Field As String, Optional Id As Integer = 1) As Object
        ' Reads the given column from the ame_gl_je header of entry Id, taking the first row and
        ' first column.
        Return GetTable("ame_gl_je", Field, Nothing, {"int_jid", "=", Id})(0)(0)
    End Function

    ' A line as typed: the account, then the debit or the credit, each closed with Enter (F12).
    Private Sub Line(Acc As String, Dr As Double, Cr As Double)
        Dim r = G.Rows(G.Rows.Add())
        ' Column 0 takes the account, then column 5 for a debit or column 6 otherwise, so
        ' Line("1000", 0, 0) types a zero credit; Dr + Cr is always the one amount that may be
        ' non-zero.
        For Each col In {0, If(Dr <> 0, 5, 6)}
            r.Cells(col).Value = If(col = 0, Acc, Dr + Cr)
            ' DGV_KeyDown acts on the current cell, so each cell is made current before F12 is
            ' sent.
            G.CurrentCell = r.Cells(col)
            J.DGV_KeyDown(G, New KeyEventArgs(Keys.F12))
        Next
    End Sub

    Private Sub Entry(Id As Integer, Modid As String, Docid As String, Amt As Double)
        ' Inserts an Open USD entry at rate 1, with a debit of Amt on 1000 and the matching credit
        ' on 4000 stored as a negative; for Amt 10 the lines hold 10 and -10, so the entry
        ' balances.
        Sql("INSERT INTO ame_gl_je (int_jid, var_modid, var_docid, var_status, dat_date, var_prefix, var_cur, dou_rate, dou_rate1, dou_tamt) " &
            "VALUES (@p0, @p1, @p2, 'Open', NOW(), 'GL-JE', 'USD', 1, 1, @p3)", Id, Modid, Docid, Amt)
        Sql("INSERT INTO ame_gl_je_det VALUES (@p0, 1, '1000', NOW(), 'one', NULL, 'DR', @p1, @p1, NULL), " &
            "(@p0, 2, '4000', NOW(), 'two', NULL, 'CR', -@p1, -@p1, NULL)", Id, Amt)
    End Sub

    <Fact>
    Public Sub LinesConvertAtTheEntryRateAndTotal()
        J.Click_New()
        ' Account 1100 (Bank EUR) makes this a EUR entry: 100 at rate 1.2 shows 120 in columns 9
        ' and 10, and the totals read 100.00 in EUR and 120.00 converted.
        Line("1100", 100, 0)
        Line("1000", 0, 100)
        Assert.Equal({"Bank EUR", "DR", "CR"}, {G(1, 0).Value, G(3, 0).Value, G(3, 1).Value})
        Assert.Equal({120.0, 120.0}, {G(9, 0).Value, G(10, 1).Value})
        Assert.Equal("EUR", C(Of CustomTextBox)("T_DR").T_2.Text)
        Assert.Equal("100.00", C(Of CustomTextBox)("T_CR").T_1.Text)
        Assert.Equal("120.00", C(Of CustomTextBox)("T_DR_FUN").T_1.Text)

        ' A rate saved for the entry's date converts the lines again.
        Answer(New Action(Of Form)(Sub(f)
                                       CType(f, MT.MT_EXC_RAT).T_RATE.Text = "1.5"
                                       CType(f, MT.MT_EXC_RAT).B_SAVE.PerformClick()
                                   End Sub))
        ' The action given to Answer fills the dialog that B_RATE opens and saves 1.5 there; the
        ' label and both lines then show 100 × 1.5 = 150.
        C(Of Button)("B_RATE").PerformClick()
        Assert.Equal("Exchange Rate : 1 EUR = 1.5 USD", C(Of Label)("L_RATE").Text)
        Assert.Equal({150.0, 150.0}, {G(9, 0).Value, G(10, 1).Value})
        Assert.Equal("150.00", C(Of CustomTextBox)("T_CR_FUN").T_1.Text)

        ' A line whose account is cleared is left out when another line's account is chosen.
        G.CurrentCell = G(0, 1) : G.BeginEdit(True) : G.EditingControl.Text = "" : G.EndEdit()
        G.CurrentCell = G(0, 0)
        ' F12 on row 0 triggers the recalculation; the emptied row 1 must not reset the currency,
        ' so T_DR keeps EUR.
        J.DGV_KeyDown(G, New KeyEventArgs(Keys.F12))
        Assert.Equal({"Bank EUR", "EUR"}, {G(1, 0).Value, C(Of CustomTextBox)("T_DR").T_2.Text})
    End Sub

    <Fact>
    Public Sub SaveRefusesBadEntriesThenInsertsAndUpdates()
        ' Refused answers the single message box with OK and passes only when Permission_Save
        ' reports a refusal (True) and the message shown contains Msg, so each fix below lets the
        ' next rule's refusal through.
        Dim Refused = Function(Msg As String) As Boolean
                          Answer(DialogResult.OK)
                          Return J.Permission_Save() AndAlso Seen(0).Contains(Msg)
                      End Function
        J.Click_New()
        Assert.True(Refused("Line Number cannot be blank"))
        Line("1000", 0, 0)
        Assert.True(Refused("amount cannot be zero"))
        J.Click_New()
        ' Account 9999 does not exist and 50 against 40 is also unbalanced; the account is refused
        ' first, and the balance is only reported after it is corrected.
        Line("9999", 50, 0) : Line("4000", 0, 40)
        Assert.True(Refused("Invalid Account"))
        G(0, 0).Value = "1000"
        Assert.True(Refused("not in balance"))
        ' A credit of 10 on 1100 balances 50 against 40 + 10; setting row 0 to 1200 then mixes a
        ' second foreign currency with 1100's EUR.
        Line("1100", 0, 10)
        G(0, 0).Value = "1200"
        Assert.True(Refused("Only one foreign currency"))
        G(0, 0).Value = "1000"
        G(4, 1).Value = "NOPE"
        Assert.True(Refused("Invalid Class"))
        G(4, 1).Value = Nothing
        C(Of ComboBox)("C_PREFIX").SelectedIndex = -1
        Assert.True(Refused("Number Prefix"))

        C(Of ComboBox)("C_PREFIX").SelectedIndex = 0
        Answer(DialogResult.OK)
        ' Because the tables were emptied this first save is entry 1, and its total is the debit
        ' side, 50.
        J.Click_Save()
        Assert.Contains("journal entry 1 has been saved", Seen(0))
        Assert.Equal({"Open", "GL-JE", 50.0}, {Value("var_status"), Value("var_modid"), Value("dou_tamt")})
        Assert.StartsWith("JE", Value("var_docid"))
        Assert.Equal(3, GetTable("ame_gl_je_det", "int_line", Nothing, {"int_jid", "=", 1}).Rows.Count)

        ' Calculate_Detail recomputes the line of the edited cell; raising row 2's credit to 20
        ' and row 0's debit to 60 keeps 60 = 40 + 20, and saving an existing entry updates it and
        ' records the user in var_modify.
        G(6, 2).Value = 20.0 : J.Calculate_Detail(6, 2)
        G(5, 0).Value = 60.0 : J.Calculate_Detail(5, 0)
        Answer(DialogResult.OK)
        J.Click_Save()
        Assert.Contains("journal entry 1 has been updated", Seen(0))
        Assert.Equal({60.0, "ADMIN"}, {Value("dou_tamt"), Value("var_modify")})
    End Sub

    <Fact>
    Public Sub InsertDetailAddsTheRoundingLineOnlyForAnUnevenConversion()
        ' A rate of 1.11 rounds unevenly: the debit 10 gives 11.10, while the credits 3.33, 3.33
        ' and 3.34 give 3.70, 3.70 and 3.71, which total 11.11.
        Sql("REPLACE INTO ame_mt_exc_rat VALUES ('EUR', 'GL', '2000-01-01', 1.11)")
        J.Click_New()
        Line("1100", 10, 0) : Line("1000", 0, 3.33) : Line("4000", 0, 3.33) : Line("6000", 0, 3.34)
        ' Insert_Detail writes the grid's lines under the given id; the 0.01 gap becomes a fifth
        ' line on 7900 with no foreign amount, so the converted debits also reach 11.11.
        J.Insert_Detail(7)
        Dim dt = GetTable("ame_gl_je_det", "var_accid, var_drcr, dou_amt, dou_funamt", "int_line", {"int_jid", "=", 7})
        Assert.Equal(5, dt.Rows.Count)
        Assert.Equal({"1100", "DR", 10.0, 11.1}, dt(0).ItemArray)
        Assert.Equal({"6000", "CR", -3.34, -3.71}, dt(3).ItemArray)
        Assert.Equal({"7900", "Dr", 0.0, 0.01}, dt(4).ItemArray)
        ' It takes the last line's date and the next line number.
        Dim d = GetTable("ame_gl_je_det", "int_line, dat_date", "int_line", {"int_jid", "=", 7})
        Assert.Equal({5, d(3)(1)}, d(4).ItemArray)
        Assert.NotEqual(1, CDate(d(4)(1)).Year)

        J.Click_New()
        ' Without the EUR account, both amounts still match after conversion, so no rounding line
        ' is added and only the two typed lines are written.
        Line("1000", 5, 0) : Line("4000", 0, 5)
        J.Insert_Detail(8)
        Assert.Equal(2, GetTable("ame_gl_je_det", "int_line", Nothing, {"int_jid", "=", 8}).Rows.Count)

        ' The lines of another module's entry are updated in place.
        Entry(9, "AP-IN", "PI-1", 30)
        ARR_INDEX(OFFSET.GL_JE) = INDEX_NUM("ame_gl_je", "9", "")
        J.B_N.PerformClick()
        G(7, 0).Value = "changed"
        J.Insert_Detail(9)
        Assert.Equal({"changed", "two"}, GetTable("ame_gl_je_det", "var_desc", "int_line", {"int_jid", "=", 9}).Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray)
    End Sub

    <Fact>
    Public Sub PostRepostDeletePostedAndDeleteFollowTheStatus()
        Entry(1, "GL-JE", "JE1", 10)
        ' With the index at -1, Next moves to the first and only entry.
        ARR_INDEX(OFFSET.GL_JE) = -1
        J.B_N.PerformClick()
        Assert.Equal("Post", Menu("M_ACTION_1").Text)
        ' No leaves the entry as it was.
        Answer(DialogResult.No)
        J.Click_Post()
        Assert.Equal("Open", Value("var_status"))
        ' Yes confirms the post and OK closes the message that follows; the menu then offers
        ' Repost and saving is disabled for the posted entry.
        Answer(DialogResult.Yes, DialogResult.OK)
        J.Click_Post()
        Assert.Equal({"Posted", "ADMIN", "Repost"}, {Value("var_status"), Value("var_post"), Menu("M_ACTION_1").Text})
        Assert.False(Menu("M_SAVE").Enabled)
        ' A line that the database refuses stops the repost with its error.
        G(7, 0).Value = New String("x"c, 300)
        Sql("UPDATE ame_gl_je SET var_post = 'X' WHERE int_jid = 1")
        Answer(DialogResult.Yes, DialogResult.OK)
        J.Click_Post()
        Assert.DoesNotContain("Repost completed", Seen(1))
        Assert.Equal("X", Value("var_post"))
        G(7, 0).Value = "one"
        Answer(DialogResult.Yes, DialogResult.OK)
        J.Click_Post()
        Assert.Contains("Repost completed", Seen(1))
        Assert.Equal("Posted", Value("var_status"))
        Answer(DialogResult.Yes, DialogResult.OK)
        ' Deleting the posting returns the entry to Open and the menu to Post; a plain delete then
        ' shows Deleted both in the row and on the status label.
        J.Click_Post_Delete()
        Assert.Equal({"Open", "Post"}, {Value("var_status"), Menu("M_ACTION_1").Text})
        Answer(DialogResult.Yes, DialogResult.OK)
        J.Click_Delete()
        Assert.Equal({"Deleted", "Deleted"}, {Value("var_status"), C(Of Label)("L_STATUS").Text})
    End Sub

    ' Answers a DIALOG by picking a row.
    Private Function Pick(Row As Integer) As Action(Of Form)
        ' Setting DialogResult on a modal form closes it, so the dialog returns OK with row Row as
        ' its current cell.
        Return Sub(f)
                   Dim d As DataGridView = f.Controls.Find("dgv", True)(0)
                   d.CurrentCell = d(0, Row)
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    <Fact>
    Public Sub EntriesAreFoundByIdByDialogAndByMoving()
        Entry(1, "GL-JE", "JE1", 10) : Entry(2, "AP-IN", "PI-7", 20) : Entry(3, "GL-JE", "JE3", 30)
        Dim Id = Function() C(Of TextBox)("T_ID").Text
        C(Of TextBox)("T_ID").Text = "2"
        ' Enter (character 13) in T_ID loads the entry with that id; entry 2 is the AP-IN one,
        ' with document PI-7 and amount 20.00.
        J.T_ID_KeyPress(Nothing, New KeyPressEventArgs(ChrW(13)))
        Assert.Equal({"2", "PI-7", "20.00"}, {Id(), C(Of TextBox)("T_NUM").Text, C(Of CustomTextBox)("T_DR").T_1.Text})
        C(Of TextBox)("T_ID").Text = "99"
        Answer(DialogResult.OK)
        J.T_ID_KeyPress(Nothing, New KeyPressEventArgs(ChrW(13)))
        Assert.Contains("No matching record", Seen(0))

        ' Clicked in turn, B_F, B_N, B_L and B_P end on entry 2, the one before the last.
        For Each b In {"B_F", "B_N", "B_L", "B_P"}
            C(Of Button)(b).PerformClick()
        Next
        Assert.Equal("2", Id())

        ' Pick(2) takes the third row of the id dialog, entry 3; in the dialog behind B_GL_JE, the
        ' first row is entry 2.
        Answer(Pick(2))
        C(Of Button)("B_ID").PerformClick()
        Assert.Equal("3", Id())
        Answer(Pick(0))
        C(Of Button)("B_GL_JE").PerformClick()
        Assert.Equal("2", Id())
    End Sub

    <Fact>
    Public Sub CopyFromLoadsThePurchasesJournalEntryIntoTheEditedOne()
        ' Purchases PI-1 and PI-2 both exist, but only PI-2 has a journal entry (id 2).
        Sql("DELETE FROM ame_ap_in") : Sql("INSERT INTO ame_ap_in (var_id) VALUES ('PI-1'), ('PI-2')")
        Entry(1, "GL-JE", "JE1", 10) : Entry(2, "AP-IN", "PI-2", 20)
        C(Of TextBox)("T_ID").Text = "1"
        J.T_ID_KeyPress(Nothing, New KeyPressEventArgs(ChrW(13)))
        ' PI-1 has no journal entry: nothing changes.
        Answer(Pick(0), DialogResult.OK)
        ' The first pick is PI-1; with no journal behind it, OK answers the no-record message and
        ' entry 1 stays loaded.
        J.Click_Copy_From()
        Assert.Contains("No matching record", Seen(1))
        Assert.Equal({"1", "JE1"}, {C(Of TextBox)("T_ID").Text, C(Of TextBox)("T_NUM").Text})
        Answer(Pick(1))
        ' Copying PI-2 brings in its document number and amount but keeps id 1, and the save
        ' menu's Tag reads Save.
        J.Click_Copy_From()
        Assert.Equal({"1", "PI-2", "20.00", "Save"}, {C(Of TextBox)("T_ID").Text, C(Of TextBox)("T_NUM").Text, C(Of CustomTextBox)("T_DR").T_1.Text, Menu("M_SAVE").Tag})
    End Sub

    <Fact>
    Public Sub DialogPagesAndSearches()
        Sql("DELETE FROM ame_mt_acc WHERE var_id LIKE 'T%'")
        For i = 1 To 25
            ' Accounts T01 to T25 are added; the first dialog opens on T21.
            Sql("INSERT INTO ame_mt_acc (var_id, var_name) VALUES (@p0, 'Test')", "T" & i.ToString("00"))
        Next
        ' n counts the active accounts and pos is T21's place among them; pages hold 20 rows, so
        ' with n = 45 and pos = 41 the dialog would open on page 3, and the last page would hold 5
        ' rows.
        Dim n As Integer = GetTable("ame_mt_acc", "COUNT(0)", Nothing, {"tin_inactive", "=", 0})(0)(0)
        Dim pos As Integer = GetTable("ame_mt_acc", "COUNT(0)", Nothing, {"tin_inactive", "=", 0, "AND", "var_id", "<=", "T21"})(0)(0)
        Using d As New DIALOG With {.Pro_ProcedureName = "AME_PRO_DIALOG_MT_ACC"}
            d.Pro_Param.Add("T21")
            d.Show() : Pump(100)
            Dim dgv As DataGridView = d.Controls.Find("dgv", True)(0), txtR As TextBox = d.Controls.Find("txtR", True)(0)
            Assert.Equal({CStr((pos - 1) \ 20 + 1), "T21"}, {txtR.Text, dgv.SelectedRows(0).Cells(0).Value})
            d.Pagination_Click(d.Controls.Find("btnF", True)(0), Nothing)
            Assert.Equal({"1", "20"}, {txtR.Text, CStr(dgv.RowCount)})
            d.Pagination_Click(d.Controls.Find("btnL", True)(0), Nothing)
            Assert.Equal({CStr((n - 1) \ 20 + 1), CStr((n - 1) Mod 20 + 1)}, {txtR.Text, CStr(dgv.RowCount)})
            ' Of the added ids, only T10 to T19 match T1, and no other account is expected to
            ' match, so ten rows remain.
            d.Controls.Find("T_SV", True)(0).Text = "T1"
            d.txtSearch_KeyPress(Nothing, New KeyPressEventArgs(ChrW(13)))
            Assert.Equal(10, dgv.RowCount)
        End Using

        ' With the image preference stored, a vendor's picture from IMG_PATH\MT_VEN shows in its row.
        Dim Folder = GetTable("ame_sys_config", "var_name", Nothing, {"var_id", "=", "IMG_PATH"})(0)(0) & "/MT_VEN/"
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        IO.Directory.CreateDirectory(Folder)
        Using b As New Bitmap(40, 40) : b.Save(Folder & "V001.png") : End Using
        ' This ame_user_img row for ADMIN and MT_VEN is what makes the Image column appear.
        Sql("REPLACE INTO ame_user_img VALUES ('ADMIN', 'MT_VEN')")
        Using d As New DIALOG With {.Pro_ProcedureName = "AME_PRO_DIALOG_MT_VEN"}
            d.Pro_Param.Add("") : d.Pro_Param.Add("TRUE")
            d.Show() : Pump(100)
            Dim dgv As DataGridView = d.Controls.Find("dgv", True)(0)
            Assert.IsAssignableFrom(Of Image)(dgv.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("Vendor Id").Value = "V001").Cells("Image").Value)
            Sql("DELETE FROM ame_user_img")
            d.LoadImage()
            ' Once the preference row is gone, LoadImage drops the column; joining the names and
            ' indexes of any remaining Image columns makes a failure show what was left.
            Assert.Equal("", String.Join(",", dgv.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Name = "Image").Select(Function(c) c.Name & c.Index)))
        End Using
    End Sub

    <Fact>
    Public Sub GridButtonPicksOrAddsAccountsAndClasses()
        ' 1300 and BR are removed first so that choosing them later goes through the add-new path.
        Sql("DELETE FROM ame_mt_acc WHERE var_id = '1300'") : Sql("DELETE FROM ame_mt_cla WHERE var_id = 'BR'")
        J.Click_New()
        G.CurrentCell = G(0, 0)
        Dim Pick = New Action(Of Form)(Sub(f)
                                           Dim d As DataGridView = f.Controls.Find("dgv", True)(0)
                                           d.CurrentCell = d.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value = "4000").Cells(0)
                                           f.DialogResult = DialogResult.OK
                                       End Sub)
        Dim AddNew = Function(Values() As String) New Action(Of Form)(Sub(f)
                                                                           Dim m As MT.MT_MASTER = f
                                                                           For i = 0 To Values.Length - 1 : m.T(i).Text = Values(i) : Next
                                                                           m.M_SAVE.PerformClick()
                                                                       End Sub)
        ' att_Button.Tag tells BTN_GRID_Click which list to open for the current cell.
        G.att_Button.Tag = "Account Id"
        Answer(Pick)
        J.BTN_GRID_Click(Nothing, Nothing)
        Assert.Equal({"4000", "Sales"}, {G(0, 0).Value, G(1, 0).Value})

        G.CurrentCell = G(0, 1)
        ' The account master takes whole-number ids only.
        Dim Acc As New MT.MT_ACC
        Acc.T(0).Text = "EXP-A"
        Answer(DialogResult.OK)
        Acc.M_SAVE.PerformClick()
        Assert.Contains("Invalid Account Id", Seen(0))
        ' Yes to the question BTN_GRID_Click asks leads to the master form, which AddNew fills
        ' field by field in order and saves; the new account then fills row 1.
        Answer(DialogResult.Yes, AddNew({"1300", "Petty Cash", "USD"}))
        J.BTN_GRID_Click(Nothing, Nothing)
        Assert.Equal({"1300", "Petty Cash"}, {G(0, 1).Value, G(1, 1).Value})

        G.CurrentCell = G(4, 1) : G.att_Button.Tag = "Class Id"
        Answer(DialogResult.Yes, AddNew({"BR", "Branch"}))
        J.BTN_GRID_Click(Nothing, Nothing)
        Assert.Equal("BR", G(4, 1).Value)
        ' Exactly one BR row exists after the add.
        Assert.Equal(1, GetTable("ame_mt_cla", "var_id", Nothing, {"var_id", "=", "BR"}).Rows.Count)
    End Sub

    <Fact>
    Public Sub SourceDocumentOpensItsModuleScreen()
        MdiForm("", "", "Test Co")
        J.Click_New()
        Try
            For Each m In {"AP-IN", "AP-RET", "AP-DN", "AP-PY", "AR-IN", "AR-RET", "AR-CN", "AR-PY", "IC-IU", "IC-ICUOM", "IC-IA", "IC-IP", "CB-CAR", "CB-CAC", "POS-AR-IN", "POS-CARD-TRAN"}
                ' Each module code maps to its table: AP-IN becomes ame_ap_in, while the POS codes
                ' drop the ame_ prefix, so POS-AR-IN becomes pos_ar_in.
                Dim Table = If(m.StartsWith("POS"), "", "ame_") & m.Replace("-", "_").ToLower
                Sql("DELETE FROM " & Table) : Sql("INSERT INTO " & Table & " (var_id) VALUES ('D1'), ('D2')")
                C(Of TextBox)("T_MOD").Text = m : C(Of TextBox)("T_NUM").Text = "D2"
                ' B_NUM opens the screen of the module in T_MOD on the document in T_NUM, titled
                ' with both, as in "AP-IN - D2".
                J.B_NUM.PerformClick()
                Assert.Contains(F.MdiChildren, Function(x) x.Text = m & " - D2")
            Next
            ' A clerk who may view the CB-CAC screen, and not CB-CAR, opens its documents.
            Sql("REPLACE INTO ame_sys_role VALUES (9, 'Clerk', 0)") : Sql("REPLACE INTO ame_user_role VALUES (9, 'CLERK')")
            ' The permission row names the module with an underscore, CB_CAC, while T_MOD holds
            ' CB-CAC.
            Sql("REPLACE INTO ame_user_per_frm (int_id, var_modid, tin_per1) VALUES (9, 'CB_CAC', 1)")
            UID = "CLERK"
            C(Of TextBox)("T_MOD").Text = "CB-CAC" : C(Of TextBox)("T_NUM").Text = "D1"
            Answer(DialogResult.OK)
            J.B_NUM.PerformClick()
            Assert.Contains(F.MdiChildren, Function(x) x.Text = "CB-CAC - D1")
        Finally
            ' F is closed in Finally so that its child screens do not outlast a failing assertion.
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AttachmentBadgeShowsOnlyForAnEntryWithFiles()
        Entry(1, "GL-JE", "JE1", 10) : Entry(2, "GL-JE", "JE2", 10)
        Dim Folder = GetTable("ame_sys_config", "var_name", Nothing, {"var_id", "=", "IMG_PATH"})(0)(0) & "/GL_JE/"
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        ' Only entry 1 gets a folder, named after its id, and a file in it.
        IO.Directory.CreateDirectory(Folder & "1")
        IO.File.WriteAllText(Folder & "1/a.txt", "a")
        For Each Id In {"1", "2"}
            C(Of TextBox)("T_ID").Text = Id
            J.T_ID_KeyPress(Nothing, New KeyPressEventArgs(ChrW(13)))
            ' M_ATTACH carries an image exactly when the loaded entry's folder holds a file.
            Assert.Equal(Id = "1", J.M_ATTACH.Image IsNot Nothing)
        Next
    End Sub
End Class
