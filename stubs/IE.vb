' Stands in for the import/export screen of the IE module that GL_JE opens (SYS_IE): export
' writes the journal entries with their lines to a CSV file the user names (one line per entry
' line, header columns first, line columns prefixed "det."); import reads such a file back as new
' Open entries, each with the next document number, and refuses the whole file when a line names
' an account not in ame_mt_acc.
Namespace Global.CustomClass.IE
    Public Class SYS_IE
        Inherits Form
        Public Enum IMP_EXP
            Import
            Export
        End Enum
        Public Enum FORM_NAME
            GL_JE
        End Enum
        Public T_FILE As New TextBox With {.Width = 260}
        Public WithEvents B_BROWSE As New Button With {.Text = "...", .Width = 30}
        Public WithEvents B_OK As New Button
        Private IE_TYPE As IMP_EXP, CAPTION As String

        Sub New(pType As IMP_EXP, pForm As FORM_NAME, pCaption As String)
            IE_TYPE = pType : CAPTION = pCaption
            B_OK.Text = pType.ToString
            Size = New Size(400, 100)
            Dim P As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            P.Controls.AddRange({T_FILE, B_BROWSE, B_OK})
            Controls.Add(P)
        End Sub

        Private Sub B_BROWSE_Click(sender As Object, e As EventArgs) Handles B_BROWSE.Click
            Using D As FileDialog = If(IE_TYPE = IMP_EXP.Export, New SaveFileDialog, New OpenFileDialog)
                D.Filter = "CSV file (*.csv)|*.csv"
                If D.ShowDialog = DialogResult.OK Then T_FILE.Text = D.FileName
            End Using
        End Sub

        Private Sub B_OK_Click(sender As Object, e As EventArgs) Handles B_OK.Click
            Try
                If T_FILE.Text.Trim = "" Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_BLANK, "file name") : Exit Sub
                If IE_TYPE = IMP_EXP.Export Then
                    Export(T_FILE.Text.Trim)
                ElseIf Not Import(T_FILE.Text.Trim) Then
                    Exit Sub
                End If
                Loading_Message(MSG_TYPE.INF, MSG_KEY.INF_SUC, IE_TYPE.ToString & " of " & CAPTION)
                DialogResult = DialogResult.OK
            Catch ex As Exception
                Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
            End Try
        End Sub

        Private Function Csv(V As IEnumerable(Of Object)) As String
            Return String.Join(",", V.Select(Function(x) """" & If(TypeOf x Is Date, CDate(x).ToString("yyyy-MM-dd HH:mm:ss"), Convert.ToString(x, Globalization.CultureInfo.InvariantCulture)).Replace("""", """""") & """"))
        End Function

        Sub Export(pFile As String)
            Dim H As DataTable = GetTable("ame_gl_je", "*", "int_jid", {"var_status", "<>", "Deleted"})
            Dim L As DataTable = GetTable("ame_gl_je_det", "*", "int_jid, int_line")
            Using W As New IO.StreamWriter(pFile)
                W.WriteLine(String.Join(",", H.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).Concat(L.Columns.Cast(Of DataColumn).Select(Function(c) "det." & c.ColumnName))))
                For Each HR As DataRow In H.Rows
                    For Each LR As DataRow In L.Select("int_jid = " & HR("int_jid"))
                        W.WriteLine(Csv(HR.ItemArray.Concat(LR.ItemArray)))
                    Next
                Next
            End Using
        End Sub

        Function Import(pFile As String) As Boolean
            Dim Head() As String, Rows As New List(Of String())
            Using P As New FileIO.TextFieldParser(pFile) With {.Delimiters = {","}, .HasFieldsEnclosedInQuotes = True}
                Head = P.ReadFields
                While Not P.EndOfData
                    Rows.Add(P.ReadFields)
                End While
            End Using
            Dim Acc As Integer = Array.IndexOf(Head, "det.var_accid")
            For Each R In Rows
                If Not Exist("ame_mt_acc", "var_id", {"var_id", "=", R(Acc)}, {}, False) Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INVALID, "account " & R(Acc)) : Return False
            Next
            Dim Id As Integer = GetTable("ame_gl_je", "COALESCE(MAX(int_jid), 0)")(0)(0)
            For Each G In Rows.GroupBy(Function(r) r(Array.IndexOf(Head, "int_jid")))
                Id += 1
                InsertTable("ame_gl_je", Fields(Head, G(0), "", Id).Concat({"var_create", UID, "dat_create", Now}).ToArray)
                For Each R In G
                    InsertTable("ame_gl_je_det", Fields(Head, R, "det.", Id).ToArray)
                Next
            Next
            Return True
        End Function

        ' Name/value pairs of the columns under pPrefix: the new id, status Open, the next document
        ' number of a GL-JE entry (as Save takes it), and no stamps of the exported entry's creation,
        ' change or posting.
        Private Function Fields(Head() As String, R() As String, pPrefix As String, Id As Integer) As List(Of Object)
            Dim F As New List(Of Object)
            For i As Integer = 0 To Head.Length - 1
                Dim N As String = Head(i)
                If pPrefix = "" And N.StartsWith("det.") Or Not N.StartsWith(pPrefix) Then Continue For
                N = N.Substring(pPrefix.Length)
                Select Case N
                    Case "var_create", "dat_create", "var_modify", "dat_modify", "var_post", "dat_post"
                    Case "int_jid" : F.AddRange({N, Id})
                    Case "var_status" : F.AddRange({N, "Open"})
                    Case "var_docid" : F.AddRange({N, If(R(Array.IndexOf(Head, "var_modid")) = "GL-JE", GetFunction("AME_FUN_PREFIX_CUSTOM", "P1", R(Array.IndexOf(Head, "var_prefix")), "P2", "GL-JE", "P3", 1), R(i))})
                    Case Else : F.AddRange({N, If(R(i) = "", DBNull.Value, R(i))})
                End Select
            Next
            Return F
        End Function
    End Class
End Namespace
