''' <summary>
''' Shows a lookup popup whose grid is filled either from a DataTable the caller hands over or from
''' a stored procedure named by Pro_ProcedureName. Callers set the Pro_ properties before the form
''' loads, because Load_Form applies Pro_AddNew and then calls Refresh_Data, which reads the other
''' settings. In procedure mode, a setup procedure decides which fixed parameters are sent,
''' Pro_Param values are appended as P1, P2… pairs, and the second result table is bound. For item,
''' employee, vendor and customer lists it also shows thumbnails from a configured image folder. The
''' popup closes on Escape in the grid or when focus leaves its children.
''' </summary>
Public Class SHOW

    Private T As TextBox
    Private ProcedureName, Column As String
    Private AllStatus As Boolean
    Private AddNew As Boolean
    ''' <summary>
    ''' Values appended to the procedure call in order; Refresh_Data may add to this very list, so a
    ''' list set through Pro_Param receives the addition too.
    ''' </summary>
    Private Param As New List(Of Object)
    ''' <summary>
    ''' When set, Refresh_Data binds this table directly, and ProcedureName then holds the value
    ''' whose row is preselected rather than a procedure name.
    ''' </summary>
    Private DT As DataTable

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Without Add New, the button is hidden and the grid takes the whole form.
    ''' </summary>
    Sub Load_Form(ByVal s As Object, ByVal e As EventArgs) Handles MyBase.Load
        If AddNew = False Then
            B_ADD.Visible = False
            DGV.Dock = DockStyle.Fill
        End If
        Refresh_Data()
    End Sub

    Sub Grid_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles DGV.LostFocus, B_ADD.LostFocus
        ' Closes the popup only when none of its direct child controls has focus, so moving focus
        ' between the grid and the Add New button keeps it open; not while it is being closed, when
        ' the grid loses focus as it goes.
        If Not Disposing AndAlso IsNothing(Me.Controls.Cast(Of Control).Where(Function(c As Control) c.Focused).FirstOrDefault) Then
            Me.Close() : Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Escape is only seen while the grid has focus.
    ''' </summary>
    Sub Grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGV.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close() : Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Errors anywhere in loading are caught at the end and shown as a message, leaving the grid as
    ''' far as it got.
    ''' </summary>
    Sub Refresh_Data()
        Dim MyDS As System.Data.DataSet
        Try
            If IsNothing(DT) Then

                Dim Para() As Object
                Dim IndexOffset As Integer
                Dim vCount As Integer
                Dim Index As Integer
                Dim ImageType As String

                ' The first row of this setup result decides the fixed parameters: a non-empty
                ' second column adds range and date entries.
                MyDS = GetProcedure("AME_PRO_LOAD_DIALOG", "P1", Me.ProcedureName)
                Dim r As DataRow = MyDS.Tables(0).Rows(0)
                Para = Nothing
                If r(1) <> "" Then
                    ' Both dates are set to the current time, and column and range are sent as
                    ' "All".
                    Para = {"int_offset", 0, "tin_count", 2, "var_column", "All", "var_range", "All", "dat_df", Now, "dat_dt", Now}
                    IndexOffset = 12
                Else
                    Para = {"int_offset", 0, "tin_count", 2, "var_column", "All"}
                    IndexOffset = 6
                End If

                Select Case Me.ProcedureName
                    ' For these three procedures a list of exactly two values gets "FALSE" as a
                    ' third.
                    Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA", "AME_PRO_DIALOG_MT_EMP"
                        If Param.Count = 2 Then
                            Param.Add("FALSE")
                        End If
                End Select

                ' Each Param value needs a name slot and a value slot after the fixed ones. For
                ' example, six fixed entries and two values give ten: "P1", v1, "P2", v2 at
                ' indexes 6 to 9.
                Array.Resize(Para, Para.Length + Param.Count * 2)

                ' vCount and Index start at zero, so names run P1, P2… in list order.
                Param.ForEach(Sub(P)
                                  Para(IndexOffset + vCount) = "P" & Index + 1
                                  Para(IndexOffset + vCount + 1) = P
                                  vCount += 2
                                  Index += 1
                              End Sub)

                MyDS = GetProcedure(ProcedureName, Para)
                If AllStatus = True Then
                    ' Any count other than one, zero included, gets an "All" row at the top with
                    ' only its first column filled.
                    If MyDS.Tables(1).Rows.Count <> 1 Then Dim N As DataRow = MyDS.Tables(1).NewRow : N(0) = "All" : MyDS.Tables(1).Rows.InsertAt(N, 0)
                End If

                Dim dt_Image As DataTable = Nothing
                ImageType = Nothing

                Select Case Me.ProcedureName
                    Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA", "AME_PRO_DIALOG_MT_EMP", "AME_PRO_DIALOG_MT_VEN", "AME_PRO_DIALOG_MT_CUS"

                        Select Case Pro_ProcedureName
                            Case "AME_PRO_DIALOG_MT_ITE", "AME_PRO_DIALOG_MT_ITE_FA"
                                ImageType = "MT_ITE"
                            Case "AME_PRO_DIALOG_MT_EMP"
                                ImageType = "MT_EMP"
                            Case "AME_PRO_DIALOG_MT_VEN"
                                ImageType = "MT_VEN"
                            Case "AME_PRO_DIALOG_MT_CUS"
                                ImageType = "MT_CUS"
                            Case Else
                                ImageType = "MT_ITE"
                        End Select

                        ' The Image column is added only when this user has a row for the image
                        ' type in ame_user_img.
                        dt_Image = GetTable("ame_user_img", "var_id", Nothing, {"var_id", "=", UID, "AND", "var_name", "=", ImageType}, Nothing, Nothing)
                        If dt_Image.Rows.Count > 0 Then
                            Dim Col As New DataColumn
                            Col.ColumnName = "Image" : Col.DataType = GetType(Image)
                            MyDS.Tables(1).Columns.Add(Col)
                        End If

                End Select

                DGV.DataSource = MyDS.Tables(1)
                ' Integer columns are shown with two decimals like the other numeric types.
                DGV.Columns.Cast(Of DataGridViewColumn).ToList.ForEach(
                Sub(c)
                    Select Case c.ValueType
                        Case GetType(Date) : c.DefaultCellStyle.Format = "dd-MMM-yyyy"
                        Case GetType(Integer), GetType(Double), GetType(Decimal)
                            c.DefaultCellStyle.Format = "N2"

                            c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                            c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case GetType(Boolean)
                            c.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            c.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End Select
                End Sub)
                DGV.AutoResizeColumns()
                If Not IsNothing(dt_Image) Then
                    If dt_Image.Rows.Count > 0 Then
                        Dim ImagePath As String
                        ' The last grid column is the one made for the Image data column added
                        ' last to the table, hidden so the zoomed column added below shows the
                        ' pictures first.
                        DGV.Columns(DGV.ColumnCount - 1).Visible = False
                        Dim MyColimg As New DataGridViewImageColumn
                        MyColimg.DataPropertyName = "Image"
                        MyColimg.Name = "Image"
                        MyColimg.DisplayIndex = 0
                        MyColimg.ImageLayout = DataGridViewImageCellLayout.Zoom
                        DGV.Columns.Add(MyColimg)
                        ' A row with no picture holds DBNull, which Mono cannot paint as an image:
                        ' it is shown empty.
                        AddHandler DGV.CellFormatting, Sub(o, ev) If ev.ColumnIndex = MyColimg.Index AndAlso IsDBNull(ev.Value) Then ev.Value = Nothing : ev.FormattingApplied = True

                        ' COALESCE turns a null folder name into an empty string. With no IMG_PATH
                        ' row, the index fails and lands in the catch.
                        ImagePath = GetTable("ame_sys_config", "COALESCE(var_name,'')", Nothing, {"var_id", "=", "IMG_PATH"}, Nothing, Nothing)(0)(0)
                        If DirectoryExists(ImagePath) Then

                            Dim ThumbFile As String

                            DGV.Rows.Cast(Of DataGridViewRow).ToList.ForEach(
                            Sub(rr)
                                Dim FullFile
                                Dim ThumbDir As String
                                ' Rows without an image name keep no picture. Each row needs an
                                ' "Image Name" column in the result.
                                If NullOK(rr.Cells("Image Name").Value) <> "" Then
                                    ThumbFile = ImagePath & "\" & ImageType & "\thumb\" & rr.Cells("Image Name").Value
                                    FullFile = ImagePath & "\" & ImageType & "\" & rr.Cells("Image Name").Value
                                    ' A stored thumbnail is used as is; otherwise one is made from
                                    ' the full file in the thumb subfolder, which is created first
                                    ' if missing.
                                    If FileExists(ThumbFile) Then
                                        rr.Cells("Image").Value = GetImage(ThumbFile)
                                    ElseIf FileExists(ImagePath & "\" & ImageType & "\" & rr.Cells("Image Name").Value) Then
                                        ThumbDir = ImagePath & "\" & ImageType & "\thumb"
                                        If Not DirectoryExists(ThumbDir) Then My.Computer.FileSystem.CreateDirectory(ThumbDir)
                                        ' The thumbnail is read back right after this call, so it
                                        ' has to leave a file at ThumbFile or the load fails into
                                        ' the catch.
                                        ResizeImage(FullFile, ThumbFile, 100, ImagePath & "\MimetixWaterMark.png")
                                        rr.Cells("Image").Value = GetImage(ThumbFile)
                                    End If
                                End If
                            End Sub)
                            ' The template covers rows created after this point; the rows already
                            ' bound are made as tall here.
                            DGV.RowTemplate.Height = 60
                            DGV.Rows.Cast(Of DataGridViewRow).ToList.ForEach(Sub(rr) rr.Height = 60)
                        End If
                    End If
                End If
            Else
                DGV.DataSource = DT
                DGV.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                DGV.ColumnHeadersVisible = False
                DGV.RowHeadersVisible = False
                ' The first row whose first cell equals ProcedureName becomes current; with no
                ' match, CurrentCell is set to Nothing.
                Dim CellActive = DGV.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells(0).Value = ProcedureName).Select(Function(r) r.Cells(0)).FirstOrDefault
                DGV.CurrentCell = CellActive
            End If

        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, New String() {ex.Message})
        End Try
    End Sub

    Function GetImage(ByVal path As String) As Image
        ' Copying into a new Bitmap lets the Using block dispose the loaded image, so the file is
        ' not left open.
        Using bmpTemp = Image.FromFile(path.Replace("\", "/"))
            Return New Bitmap(bmpTemp)
        End Using
    End Function

    Public Property Pro_TextBox() As TextBox
        Get
            Return T
        End Get
        Set(ByVal value As TextBox)
            T = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles as the value to preselect when Pro_DT is set.
    ''' </summary>
    Property Pro_ProcedureName() As String
        Get
            Return ProcedureName
        End Get
        Set(ByVal value As String)
            ProcedureName = value
        End Set
    End Property

    Property Pro_Column() As String
        Get
            Return Column
        End Get
        Set(ByVal value As String)
            Column = value
        End Set
    End Property

    Property Pro_AllStatus() As Boolean
        Get
            Return AllStatus
        End Get
        Set(ByVal value As Boolean)
            AllStatus = value
        End Set
    End Property

    Property Pro_AddNew() As Boolean
        Get
            Return AddNew
        End Get
        Set(ByVal value As Boolean)
            AddNew = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the given list itself, so Refresh_Data's added "FALSE" shows up in it.
    ''' </summary>
    Property Pro_Param() As List(Of Object)
        Get
            Return Param
        End Get
        Set(ByVal value As List(Of Object))
            Param = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this switches Refresh_Data to direct binding without any procedure call.
    ''' </summary>
    Property Pro_DT() As DataTable
        Get
            Return DT
        End Get
        Set(ByVal value As DataTable)
            DT = value
        End Set
    End Property

End Class
