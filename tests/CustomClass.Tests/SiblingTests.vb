Imports CustomClass.IE
Imports CustomClass.MT

''' <summary>
''' The journal entry's functions that run through the sibling modules' stand-ins: print, export/import
''' and attachments.
''' </summary>
Public Class SiblingTests
    Public Sub New()
        UID = "ADMIN"
        ' Test entries are found by document ids starting T-; their lines go first, while the
        ' headers the subquery reads still exist.
        Sql("DELETE FROM ame_gl_je_det WHERE int_jid IN (SELECT int_jid FROM ame_gl_je WHERE var_docid LIKE 'T-%')")
        Sql("DELETE FROM ame_gl_je WHERE var_docid LIKE 'T-%'")
        ' Entry 9001 is a posted AP-IN journal of 250 with two lines; 9002 is an Open GL-JE entry
        ' of 5 with document T-JE.
        Sql("INSERT INTO ame_gl_je (int_jid, var_modid, var_doctype, var_docid, var_desc, var_status, dat_date, var_cur, dou_rate, dou_rate1) VALUES (9001, 'AP-IN', 'Purchase', 'T-PI2', 'from purchase', 'Posted', '2025-01-06', 'USD', 1, 1)")
        Sql("INSERT INTO ame_gl_je_det VALUES (9001, 1, '6000', '2025-01-06', 'buy', '', 'DR', 250, 250, 'HQ'), (9001, 2, '1000', '2025-01-06', 'pay', '', 'CR', -250, -250, 'HQ')")
        Sql("INSERT INTO ame_gl_je (int_jid, var_modid, var_docid, var_status, dat_date, var_prefix, var_cur, dou_rate, dou_rate1) VALUES (9002, 'GL-JE', 'T-JE', 'Open', '2025-01-07', 'GL-JE', 'USD', 1, 1)")
        Sql("INSERT INTO ame_gl_je_det VALUES (9002, 1, '6000', '2025-01-07', 'fee', '', 'DR', 5, 5, 'HQ'), (9002, 2, '1000', '2025-01-07', 'pay', '', 'CR', -5, -5, 'HQ')")
    End Sub

    ' The journal entry screen in the main window, showing entry 9001.
    Private Function OpenEntry() As GL_JE
        MdiForm("", "", "Test Co")
        Dim je As New GL_JE With {.MdiParent = F}
        je.Show()
        je.Controls.Find("T_ID", True)(0).Text = "9001"
        ' Typing the id and pressing Enter loads the entry, as a user would.
        je.T_ID_KeyPress(Nothing, New KeyPressEventArgs(ChrW(13)))
        Return je
    End Function

    Private Sub Menu(je As GL_JE, Name As String)
        ' Find with True searches drop-down items too, and Menu_Click runs as if the item had been
        ' clicked.
        je.Menu_Click(je.MAIN.Items.Find(Name, True)(0), EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub PrintShowsTheEntryAndRefusesAMissingReportFile()
        Dim je = OpenEntry()
        Dim rpt = IO.Path.Combine(Application.StartupPath, "File", "RPT", "RPT_JE.rpt")
        Try
            Dim Rows As Integer = -1
            Answer(New Action(Of Form)(Sub(f)
                                           ' The report grid has one row for each journal line, so
                                           ' entry 9001 gives 2.
                                           Rows = CType(f, Rep1.RPT_JE).CRV.Grid.Rows.Count
                                           f.Close()
                                       End Sub))
            Menu(je, "M_PRINT")
            Assert.Equal(2, Rows)

            ' Renaming the report file makes printing fail with a message that names it; Finally
            ' renames it back even if an assertion fails.
            IO.File.Move(rpt, rpt & ".off")
            Answer(DialogResult.OK)
            Menu(je, "M_PRINT")
            Assert.Contains("RPT_JE.rpt", Seen(0))
        Finally
            If IO.File.Exists(rpt & ".off") Then IO.File.Move(rpt & ".off", rpt)
            F.Close()
        End Try
    End Sub

    ' Answers SYS_IE: names the file and runs it once the answer is given, as the message it shows
    ' is answered next; a refused import leaves the window open, so it is closed.
    Private Function Run(File As String, Close As Boolean) As Action(Of Form)
        Return Sub(f) f.BeginInvoke(Sub()
                                        CType(f, SYS_IE).T_FILE.Text = File
                                        CType(f, SYS_IE).B_OK.PerformClick()
                                        If Close Then f.Close()
                                    End Sub)
    End Function

    <Fact>
    Public Sub ExportedEntriesImportAsNewOpenEntries()
        Dim je = OpenEntry()
        Dim csv = IO.Path.GetTempFileName()
        ' Last starts at Integer.MaxValue so that cleanup deletes nothing if the export fails
        ' before Last is read.
        Dim Last As Integer = Integer.MaxValue
        Try
            Answer(Run(csv, False), DialogResult.OK)
            Menu(je, "M_EXP")
            ' Last is the highest id before the import, so every entry the import adds lies above
            ' it.
            Last = GetTable("ame_gl_je", "MAX(int_jid)")(0)(0)
            ' Keeps the header (index 0) and the lines of the two test entries, so only those are
            ' imported.
            IO.File.WriteAllLines(csv, IO.File.ReadAllLines(csv).Where(Function(l, i) i = 0 Or l.Contains("""T-PI2""") Or l.Contains("""T-JE""")))
            ' The next number is read before the import, since the import takes it.
            Dim NextNum As String = GetFunction("AME_FUN_PREFIX_CUSTOM", "P1", "GL-JE", "P2", "GL-JE", "P3", 0)
            Answer(Run(csv, False), DialogResult.OK)
            Menu(je, "M_IMP")
            Dim dt = GetTable("ame_gl_je J JOIN ame_gl_je_det D ON D.int_jid = J.int_jid", "J.var_status, D.var_accid, D.dou_amt", "D.int_line", {"J.var_docid", "=", "T-PI2", "AND", "J.int_jid", "<>", 9001})
            Assert.Equal({"Open|6000|250", "Open|1000|-250"}, dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray)
            ' A journal entry of its own takes the next document number, as Save does.
            Assert.Equal({"T-JE", NextNum}, GetTable("ame_gl_je", "var_docid", "int_jid", {"var_modid", "=", "GL-JE", "AND", "int_jid", ">=", 9002}).Rows.Cast(Of DataRow).Select(Function(r) r(0)).ToArray)
        Finally
            ' Lines are deleted before their headers, both limited to ids above Last.
            Sql("DELETE FROM ame_gl_je_det WHERE int_jid > @p0", Last)
            Sql("DELETE FROM ame_gl_je WHERE int_jid > @p0", Last)
            IO.File.Delete(csv)
            F.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ImportRefusesALineWithAnUnknownAccount()
        Dim csv = IO.Path.GetTempFileName()
        ' The second line names an account that does not exist; the whole entry, valid first line
        ' included, must not be saved.
        IO.File.WriteAllLines(csv, {"int_jid,var_docid,det.int_line,det.var_accid,det.dou_amt", "1,T-X,1,6000,5", "1,T-X,2,NO-SUCH,-5"})
        Answer(Run(csv, True), DialogResult.OK)
        ' ShowDialog blocks until Run's deferred action closes the refused import window.
        Call New SYS_IE(SYS_IE.IMP_EXP.Import, SYS_IE.FORM_NAME.GL_JE, "journal entry").ShowDialog()
        Assert.Contains("NO-SUCH", Seen(1))
        Assert.Equal(0, GetTable("ame_gl_je", "int_jid", Nothing, {"var_docid", "=", "T-X"}).Rows.Count)
        IO.File.Delete(csv)
    End Sub

    <Fact>
    Public Sub AttachmentIsCopiedAndCountedOnTheMenu()
        Dim je = OpenEntry()
        Dim dir = GetTable("ame_sys_config", "var_name", Nothing, {"var_id", "=", "IMG_PATH"})(0)(0) & "/GL_JE/9001"
        ' The entry's folder is removed first, so the copied file can only come from this upload.
        If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
        Dim src = IO.Path.GetTempFileName()
        Try
            Answer(New Action(Of Form)(Sub(f)
                                           CType(f, MT_UPLOAD).Upload(src)
                                           f.Close()
                                       End Sub))
            Menu(je, "M_ATTACH")
            Assert.True(IO.File.Exists(dir & "/" & IO.Path.GetFileName(src)))
            ' M_ATTACH gets an image once the entry's folder holds a file.
            Assert.NotNull(je.M_ATTACH.Image)
        Finally
            IO.File.Delete(src)
            F.Close()
        End Try
    End Sub
End Class
