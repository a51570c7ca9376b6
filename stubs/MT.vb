' Stands in for the master-file screens of the MT module that GL_JE opens: the account and class
' masters (MT_ACC, whole-number ids only, and MT_CLA: save a new record to ame_mt_acc /
' ame_mt_cla, list it in DGV and return Yes), the exchange-rate screen (MT_EXC_RAT: save a rate
' for the currency Param(0) on D_DATE for the modules ticked in C_LIST) and the attachment upload
' (MT_UPLOAD: copy chosen files into IMG_PATH\<Param(0)>\<Param(1)>).
Namespace Global.CustomClass.MT
    Public Class MT_MASTER
        Inherits Form
        Public M_NEW As New ToolStripMenuItem("New")
        Public M_SAVE As New ToolStripMenuItem("Save")
        Public DGV As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Public T() As TextBox
        Private TBL As String, FLD(), HDR() As String

        Sub New(pTable As String, pText As String, pField() As String, pHeader() As String)
            TBL = pTable : FLD = pField : HDR = pHeader : Text = pText
            Size = New Size(640, 360)
            Dim P As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 56}
            T = FLD.Select(Function(x) New TextBox With {.Name = x, .Width = 100}).ToArray
            For i As Integer = 0 To T.Length - 1
                P.Controls.AddRange({New Label With {.Text = HDR(i), .AutoSize = True}, T(i)})
            Next
            Dim MS As New MenuStrip
            MS.Items.AddRange({M_NEW, M_SAVE})
            Controls.AddRange({DGV, P, MS})
            AddHandler M_NEW.Click, Sub() T.ToList.ForEach(Sub(x) x.Clear())
            AddHandler M_SAVE.Click, AddressOf Click_Save
            AddHandler Load, Sub() LoadList("")
        End Sub

        Sub LoadList(pId As String)
            DGV.DataSource = GetTable(TBL, String.Join(", ", FLD.Select(Function(x, i) x & " AS `" & HDR(i) & "`")), "var_id")
            For Each R As DataGridViewRow In DGV.Rows
                If R.Cells(0).Value.ToString = pId Then DGV.CurrentCell = R.Cells(0)
            Next
        End Sub

        Sub Click_Save()
            Try
                Dim Id As String = T(0).Text.Trim
                If Id = "" Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_BLANK, HDR(0)) : Exit Sub
                ' GL_JE reads account ids as whole numbers.
                If TypeOf Me Is MT_ACC AndAlso Not Integer.TryParse(Id, New Integer) Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INVALID, HDR(0)) : Exit Sub
                If Exist(TBL, "var_id", {"var_id", "=", Id}, {HDR(0), Id}) Then Exit Sub
                InsertTable(TBL, FLD.SelectMany(Function(x, i) New Object() {x, T(i).Text.Trim}).Concat({"tin_inactive", 0}).ToArray)
                LoadList(Id)
                DialogResult = DialogResult.Yes
            Catch ex As Exception
                Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
            End Try
        End Sub
    End Class

    Public Class MT_ACC
        Inherits MT_MASTER
        Sub New()
            MyBase.New("ame_mt_acc", "Account", {"var_id", "var_name", "var_cur"}, {"Account Id", "Account Name", "Currency"})
        End Sub
    End Class

    Public Class MT_CLA
        Inherits MT_MASTER
        Sub New()
            MyBase.New("ame_mt_cla", "Class", {"var_id", "var_name"}, {"Class Id", "Class Name"})
        End Sub
    End Class

    Public Class MT_EXC_RAT
        Inherits Form
        Public Param As New ArrayList
        Public D_DATE As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "dd-MMM-yyyy"}
        Public C_LIST As New CheckedListBox With {.Height = 70, .CheckOnClick = True}
        Public T_RATE As New TextBox
        Public WithEvents B_SAVE As New Button With {.Text = "Save"}

        Sub New()
            Text = "Exchange Rate"
            Size = New Size(260, 230)
            C_LIST.Items.AddRange({"AP", "AR", "CB", "GL"})
            Dim P As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown}
            P.Controls.AddRange({D_DATE, C_LIST, T_RATE, B_SAVE})
            Controls.Add(P)
            AcceptButton = B_SAVE
            AddHandler Load, Sub() Text &= " - " & Param(0)
        End Sub

        Private Sub B_SAVE_Click(sender As Object, e As EventArgs) Handles B_SAVE.Click
            Dim Rate As Double = ToDoubleNoRound(T_RATE.Text.Trim)
            If Rate <= 0 Then Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_INVALID, "rate") : Exit Sub
            For Each M As String In C_LIST.CheckedItems
                DeleteTable("ame_mt_exc_rat", "var_cur", "=", Param(0), "AND", "var_mod", "=", M, "AND", "dat_date", "=", D_DATE.Value.Date)
                InsertTable("ame_mt_exc_rat", "var_cur", Param(0), "var_mod", M, "dat_date", D_DATE.Value.Date, "dou_rate", Rate)
            Next
            DialogResult = DialogResult.OK
        End Sub
    End Class

    Public Class MT_UPLOAD
        Inherits Form
        Public Param As New ArrayList
        Public LST As New ListBox With {.Dock = DockStyle.Fill}
        Public WithEvents B_ADD As New Button With {.Text = "Add File...", .Dock = DockStyle.Bottom}

        Sub New()
            Text = "Attach Files"
            Size = New Size(360, 260)
            Controls.AddRange({LST, B_ADD})
            AddHandler Load, Sub() LoadFiles()
        End Sub

        Function Folder() As String
            Return GetTable("ame_sys_config", "var_name", Nothing, {"var_id", "=", "IMG_PATH"})(0)(0) & "\" & Param(0) & "\" & Param(1)
        End Function

        Sub LoadFiles()
            LST.Items.Clear()
            If IO.Directory.Exists(Folder) Then LST.Items.AddRange(IO.Directory.GetFiles(Folder).Select(Function(x) IO.Path.GetFileName(x)).ToArray)
        End Sub

        Sub Upload(pFile As String)
            IO.Directory.CreateDirectory(Folder)
            IO.File.Copy(pFile, Folder() & "\" & IO.Path.GetFileName(pFile), True)
            LoadFiles()
        End Sub

        Private Sub B_ADD_Click(sender As Object, e As EventArgs) Handles B_ADD.Click
            Using D As New OpenFileDialog With {.Multiselect = True}
                If D.ShowDialog = DialogResult.OK Then D.FileNames.ToList.ForEach(AddressOf Upload)
            End Using
        End Sub
    End Class
End Namespace
