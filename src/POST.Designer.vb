Imports MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class POST
    Inherits System.Windows.Forms.Form

    Dim P1 As String
    Dim AT As Action
    Dim Da() As MySqlDataAdapter
    Dim Ds As DataSet

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MAIN = New System.Windows.Forms.MenuStrip()
        Me.M_OPEN = New System.Windows.Forms.ToolStripMenuItem()
        Me.M_POST = New System.Windows.Forms.ToolStripMenuItem()
        Me.M_REPOST = New System.Windows.Forms.ToolStripMenuItem()
        Me.M_DELETE = New System.Windows.Forms.ToolStripMenuItem()
        Me.M_CLOSE = New System.Windows.Forms.ToolStripMenuItem()
        Me.L_TYPE = New System.Windows.Forms.Label()
        Me.C_TYPE = New System.Windows.Forms.ComboBox()
        Me.G_SEARCH = New System.Windows.Forms.GroupBox()
        Me.C_RANGE = New System.Windows.Forms.ComboBox()
        Me.T_SEARCH = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.D_T = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.C_SEARCH = New System.Windows.Forms.ComboBox()
        Me.D_F = New System.Windows.Forms.DateTimePicker()
        Me.C_STATUS = New System.Windows.Forms.ComboBox()
        Me.DGV = New CustomClass.CustomDataGridView()
        Me.MAIN.SuspendLayout()
        Me.G_SEARCH.SuspendLayout()
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MAIN
        '
        Me.MAIN.AllowMerge = False
        Me.MAIN.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.MAIN.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MAIN.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.M_OPEN, Me.M_POST, Me.M_REPOST, Me.M_DELETE, Me.M_CLOSE})
        Me.MAIN.Location = New System.Drawing.Point(0, 0)
        Me.MAIN.Name = "MAIN"
        Me.MAIN.Size = New System.Drawing.Size(964, 24)
        Me.MAIN.TabIndex = 1
        '
        'M_OPEN
        '
        Me.M_OPEN.Name = "M_OPEN"
        Me.M_OPEN.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.M_OPEN.Size = New System.Drawing.Size(48, 20)
        Me.M_OPEN.Text = "Open"
        '
        'M_POST
        '
        Me.M_POST.Name = "M_POST"
        Me.M_POST.Size = New System.Drawing.Size(42, 20)
        Me.M_POST.Text = "Post"
        '
        'M_REPOST
        '
        Me.M_REPOST.Name = "M_REPOST"
        Me.M_REPOST.Size = New System.Drawing.Size(55, 20)
        Me.M_REPOST.Text = "Repost"
        '
        'M_DELETE
        '
        Me.M_DELETE.Name = "M_DELETE"
        Me.M_DELETE.Size = New System.Drawing.Size(156, 20)
        Me.M_DELETE.Text = "Delete Posted Transaction"
        '
        'M_CLOSE
        '
        Me.M_CLOSE.Name = "M_CLOSE"
        Me.M_CLOSE.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.M_CLOSE.Size = New System.Drawing.Size(47, 20)
        Me.M_CLOSE.Text = "Close"
        '
        'L_TYPE
        '
        Me.L_TYPE.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_TYPE.Location = New System.Drawing.Point(12, 36)
        Me.L_TYPE.Name = "L_TYPE"
        Me.L_TYPE.Size = New System.Drawing.Size(106, 23)
        Me.L_TYPE.TabIndex = 17
        Me.L_TYPE.Text = "Module"
        Me.L_TYPE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C_TYPE
        '
        Me.C_TYPE.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_TYPE.FormattingEnabled = True
        Me.C_TYPE.Location = New System.Drawing.Point(124, 36)
        Me.C_TYPE.Name = "C_TYPE"
        Me.C_TYPE.Size = New System.Drawing.Size(160, 23)
        Me.C_TYPE.TabIndex = 18
        '
        'G_SEARCH
        '
        Me.G_SEARCH.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.G_SEARCH.Controls.Add(Me.C_RANGE)
        Me.G_SEARCH.Controls.Add(Me.T_SEARCH)
        Me.G_SEARCH.Controls.Add(Me.Label3)
        Me.G_SEARCH.Controls.Add(Me.D_T)
        Me.G_SEARCH.Controls.Add(Me.Label2)
        Me.G_SEARCH.Controls.Add(Me.Label1)
        Me.G_SEARCH.Controls.Add(Me.C_SEARCH)
        Me.G_SEARCH.Controls.Add(Me.D_F)
        Me.G_SEARCH.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G_SEARCH.Location = New System.Drawing.Point(12, 65)
        Me.G_SEARCH.Name = "G_SEARCH"
        Me.G_SEARCH.Size = New System.Drawing.Size(940, 87)
        Me.G_SEARCH.TabIndex = 20
        Me.G_SEARCH.TabStop = False
        Me.G_SEARCH.Text = "Search"
        '
        'C_RANGE
        '
        Me.C_RANGE.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.C_RANGE.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.C_RANGE.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_RANGE.FormattingEnabled = True
        Me.C_RANGE.Location = New System.Drawing.Point(112, 21)
        Me.C_RANGE.Name = "C_RANGE"
        Me.C_RANGE.Size = New System.Drawing.Size(160, 23)
        Me.C_RANGE.TabIndex = 1
        '
        'T_SEARCH
        '
        Me.T_SEARCH.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_SEARCH.Location = New System.Drawing.Point(281, 53)
        Me.T_SEARCH.Name = "T_SEARCH"
        Me.T_SEARCH.Size = New System.Drawing.Size(653, 23)
        Me.T_SEARCH.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(407, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(21, 23)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "To"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'D_T
        '
        Me.D_T.CustomFormat = "dd-MMM-yyyy"
        Me.D_T.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.D_T.Location = New System.Drawing.Point(434, 21)
        Me.D_T.Name = "D_T"
        Me.D_T.Size = New System.Drawing.Size(120, 23)
        Me.D_T.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 23)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Dates"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 23)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Search By"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C_SEARCH
        '
        Me.C_SEARCH.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.C_SEARCH.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.C_SEARCH.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_SEARCH.FormattingEnabled = True
        Me.C_SEARCH.Location = New System.Drawing.Point(112, 53)
        Me.C_SEARCH.Name = "C_SEARCH"
        Me.C_SEARCH.Size = New System.Drawing.Size(160, 23)
        Me.C_SEARCH.TabIndex = 7
        '
        'D_F
        '
        Me.D_F.CustomFormat = "dd-MMM-yyyy"
        Me.D_F.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.D_F.Location = New System.Drawing.Point(281, 21)
        Me.D_F.Name = "D_F"
        Me.D_F.Size = New System.Drawing.Size(120, 23)
        Me.D_F.TabIndex = 3
        '
        'C_STATUS
        '
        Me.C_STATUS.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_STATUS.FormattingEnabled = True
        Me.C_STATUS.Location = New System.Drawing.Point(296, 36)
        Me.C_STATUS.Name = "C_STATUS"
        Me.C_STATUS.Size = New System.Drawing.Size(160, 23)
        Me.C_STATUS.TabIndex = 22
        '
        'DGV
        '
        Me.DGV.AllowUserToAddRows = False
        Me.DGV.AllowUserToDeleteRows = False
        Me.DGV.AllowUserToResizeRows = False
        Me.DGV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV.BackgroundColor = System.Drawing.Color.White
        Me.DGV.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DGV.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Khmer UI", 8.25!)
        Me.DGV.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Khmer UI", 8.25!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV.DefaultCellStyle = DataGridViewCellStyle2
        Me.DGV.GridColor = System.Drawing.SystemColors.Control
        Me.DGV.IsDisplayRowNumber = True
        Me.DGV.IsNumberDoubleFormatIndex = New String(-1) {}
        Me.DGV.IsNumberDoubleIndex = New Integer(-1) {}
        Me.DGV.IsNumberIntegerFormatIndex = New String(-1) {}
        Me.DGV.IsNumberIntegerIndex = New Integer(-1) {}
        Me.DGV.Location = New System.Drawing.Point(12, 158)
        Me.DGV.Name = "DGV"
        Me.DGV.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Khmer UI", 8.25!)
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(4)
        Me.DGV.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGV.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV.RowTemplate.Height = 23
        Me.DGV.ShowButtonImage = Nothing
        Me.DGV.ShowButtonIndex = New Integer(-1) {}
        Me.DGV.ShowEditingIcon = False
        Me.DGV.Size = New System.Drawing.Size(940, 441)
        Me.DGV.TabIndex = 16
        '
        'POST
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(964, 611)
        Me.Controls.Add(Me.C_STATUS)
        Me.Controls.Add(Me.G_SEARCH)
        Me.Controls.Add(Me.L_TYPE)
        Me.Controls.Add(Me.C_TYPE)
        Me.Controls.Add(Me.DGV)
        Me.Controls.Add(Me.MAIN)
        Me.Name = "POST"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "POST"
        Me.Text = "Post Transactions"
        Me.MAIN.ResumeLayout(False)
        Me.MAIN.PerformLayout()
        Me.G_SEARCH.ResumeLayout(False)
        Me.G_SEARCH.PerformLayout()
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MAIN As System.Windows.Forms.MenuStrip
    Friend WithEvents M_OPEN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_CLOSE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents L_TYPE As System.Windows.Forms.Label
    Friend WithEvents G_SEARCH As System.Windows.Forms.GroupBox
    Friend WithEvents T_SEARCH As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents D_T As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents D_F As System.Windows.Forms.DateTimePicker
    Public WithEvents C_TYPE As System.Windows.Forms.ComboBox
    Public WithEvents C_RANGE As System.Windows.Forms.ComboBox
    Public WithEvents C_SEARCH As System.Windows.Forms.ComboBox
    Public WithEvents C_STATUS As System.Windows.Forms.ComboBox
    Public WithEvents DGV As CustomClass.CustomDataGridView
    Friend WithEvents M_POST As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_REPOST As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_DELETE As System.Windows.Forms.ToolStripMenuItem
End Class
