<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DIALOG
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DIALOG))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.C_SB = New System.Windows.Forms.ComboBox()
        Me.L_SB = New System.Windows.Forms.Label()
        Me.T_SV = New System.Windows.Forms.TextBox()
        Me.D_F = New System.Windows.Forms.DateTimePicker()
        Me.D_T = New System.Windows.Forms.DateTimePicker()
        Me.L_RANGE = New System.Windows.Forms.Label()
        Me.L_T = New System.Windows.Forms.Label()
        Me.btnN = New System.Windows.Forms.Button()
        Me.btnL = New System.Windows.Forms.Button()
        Me.btnF = New System.Windows.Forms.Button()
        Me.btnP = New System.Windows.Forms.Button()
        Me.txtR = New System.Windows.Forms.TextBox()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblR = New System.Windows.Forms.Label()
        Me.C_RANGE = New System.Windows.Forms.ComboBox()
        Me.B_ADD = New System.Windows.Forms.Button()
        Me.dgv = New CustomClass.CustomDataGridView()
        Me.K_IMG = New System.Windows.Forms.CheckBox()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C_SB
        '
        Me.C_SB.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.C_SB.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.C_SB.BackColor = System.Drawing.Color.White
        Me.C_SB.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_SB.ItemHeight = 15
        Me.C_SB.Location = New System.Drawing.Point(101, 41)
        Me.C_SB.Name = "C_SB"
        Me.C_SB.Size = New System.Drawing.Size(200, 23)
        Me.C_SB.TabIndex = 6
        '
        'L_SB
        '
        Me.L_SB.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_SB.Location = New System.Drawing.Point(10, 41)
        Me.L_SB.Name = "L_SB"
        Me.L_SB.Size = New System.Drawing.Size(86, 23)
        Me.L_SB.TabIndex = 5
        Me.L_SB.Text = "Search By"
        Me.L_SB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'T_SV
        '
        Me.T_SV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_SV.BackColor = System.Drawing.Color.White
        Me.T_SV.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_SV.Location = New System.Drawing.Point(307, 41)
        Me.T_SV.Name = "T_SV"
        Me.T_SV.Size = New System.Drawing.Size(468, 23)
        Me.T_SV.TabIndex = 7
        '
        'D_F
        '
        Me.D_F.CustomFormat = "dd-MMM-yyyy"
        Me.D_F.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.D_F.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.D_F.Location = New System.Drawing.Point(307, 12)
        Me.D_F.Name = "D_F"
        Me.D_F.Size = New System.Drawing.Size(120, 23)
        Me.D_F.TabIndex = 2
        '
        'D_T
        '
        Me.D_T.CustomFormat = "dd-MMM-yyyy"
        Me.D_T.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.D_T.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.D_T.Location = New System.Drawing.Point(460, 12)
        Me.D_T.Name = "D_T"
        Me.D_T.Size = New System.Drawing.Size(120, 23)
        Me.D_T.TabIndex = 4
        '
        'L_RANGE
        '
        Me.L_RANGE.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_RANGE.Location = New System.Drawing.Point(10, 12)
        Me.L_RANGE.Name = "L_RANGE"
        Me.L_RANGE.Size = New System.Drawing.Size(86, 23)
        Me.L_RANGE.TabIndex = 0
        Me.L_RANGE.Text = "Dates"
        Me.L_RANGE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_T
        '
        Me.L_T.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_T.Location = New System.Drawing.Point(433, 12)
        Me.L_T.Name = "L_T"
        Me.L_T.Size = New System.Drawing.Size(21, 23)
        Me.L_T.TabIndex = 3
        Me.L_T.Text = "To"
        Me.L_T.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnN
        '
        Me.btnN.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnN.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnN.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btnN.FlatAppearance.BorderSize = 0
        Me.btnN.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.Control
        Me.btnN.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Control
        Me.btnN.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Control
        Me.btnN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnN.Image = CType(resources.GetObject("btnN.Image"), System.Drawing.Image)
        Me.btnN.Location = New System.Drawing.Point(835, 526)
        Me.btnN.Name = "btnN"
        Me.btnN.Size = New System.Drawing.Size(16, 23)
        Me.btnN.TabIndex = 15
        Me.btnN.TabStop = False
        Me.btnN.UseVisualStyleBackColor = True
        '
        'btnL
        '
        Me.btnL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnL.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnL.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btnL.FlatAppearance.BorderSize = 0
        Me.btnL.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.Control
        Me.btnL.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Control
        Me.btnL.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Control
        Me.btnL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnL.Image = CType(resources.GetObject("btnL.Image"), System.Drawing.Image)
        Me.btnL.Location = New System.Drawing.Point(857, 526)
        Me.btnL.Name = "btnL"
        Me.btnL.Size = New System.Drawing.Size(16, 23)
        Me.btnL.TabIndex = 16
        Me.btnL.TabStop = False
        Me.btnL.UseVisualStyleBackColor = True
        '
        'btnF
        '
        Me.btnF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnF.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btnF.FlatAppearance.BorderSize = 0
        Me.btnF.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.Control
        Me.btnF.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Control
        Me.btnF.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Control
        Me.btnF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnF.Image = CType(resources.GetObject("btnF.Image"), System.Drawing.Image)
        Me.btnF.Location = New System.Drawing.Point(733, 526)
        Me.btnF.Name = "btnF"
        Me.btnF.Size = New System.Drawing.Size(16, 23)
        Me.btnF.TabIndex = 12
        Me.btnF.TabStop = False
        Me.btnF.UseVisualStyleBackColor = True
        '
        'btnP
        '
        Me.btnP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnP.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btnP.FlatAppearance.BorderSize = 0
        Me.btnP.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.Control
        Me.btnP.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.Control
        Me.btnP.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Control
        Me.btnP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnP.Image = CType(resources.GetObject("btnP.Image"), System.Drawing.Image)
        Me.btnP.Location = New System.Drawing.Point(755, 526)
        Me.btnP.Name = "btnP"
        Me.btnP.Size = New System.Drawing.Size(16, 23)
        Me.btnP.TabIndex = 13
        Me.btnP.TabStop = False
        Me.btnP.UseVisualStyleBackColor = True
        '
        'txtR
        '
        Me.txtR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtR.BackColor = System.Drawing.Color.White
        Me.txtR.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtR.Location = New System.Drawing.Point(777, 526)
        Me.txtR.Name = "txtR"
        Me.txtR.ReadOnly = True
        Me.txtR.Size = New System.Drawing.Size(52, 23)
        Me.txtR.TabIndex = 14
        Me.txtR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.Location = New System.Drawing.Point(12, 526)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(70, 23)
        Me.btnSelect.TabIndex = 9
        Me.btnSelect.Text = "Select"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(88, 526)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(70, 23)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblR
        '
        Me.lblR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblR.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblR.Location = New System.Drawing.Point(264, 526)
        Me.lblR.Name = "lblR"
        Me.lblR.Size = New System.Drawing.Size(463, 23)
        Me.lblR.TabIndex = 11
        Me.lblR.Text = "Loading"
        Me.lblR.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'C_RANGE
        '
        Me.C_RANGE.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.C_RANGE.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.C_RANGE.BackColor = System.Drawing.Color.White
        Me.C_RANGE.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C_RANGE.ItemHeight = 15
        Me.C_RANGE.Location = New System.Drawing.Point(101, 12)
        Me.C_RANGE.Name = "C_RANGE"
        Me.C_RANGE.Size = New System.Drawing.Size(200, 23)
        Me.C_RANGE.TabIndex = 1
        '
        'B_ADD
        '
        Me.B_ADD.FlatAppearance.BorderSize = 0
        Me.B_ADD.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.B_ADD.Location = New System.Drawing.Point(164, 526)
        Me.B_ADD.Name = "B_ADD"
        Me.B_ADD.Size = New System.Drawing.Size(80, 23)
        Me.B_ADD.TabIndex = 17
        Me.B_ADD.Text = "Add New"
        Me.B_ADD.UseVisualStyleBackColor = True
        '
        'dgv
        '
        Me.dgv.AllowUserToAddRows = False
        Me.dgv.AllowUserToDeleteRows = False
        Me.dgv.AllowUserToResizeRows = False
        Me.dgv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv.BackgroundColor = System.Drawing.Color.White
        Me.dgv.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgv.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Khmer UI", 8.25!)
        Me.dgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgv.GridColor = System.Drawing.SystemColors.Control
        Me.dgv.IsNumberDoubleFormatIndex = New String(-1) {}
        Me.dgv.IsNumberDoubleIndex = New Integer(-1) {}
        Me.dgv.IsNumberIntegerFormatIndex = New String(-1) {}
        Me.dgv.IsNumberIntegerIndex = New Integer(-1) {}
        Me.dgv.Location = New System.Drawing.Point(12, 70)
        Me.dgv.MultiSelect = False
        Me.dgv.Name = "dgv"
        Me.dgv.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgv.RowHeadersWidth = 16
        Me.dgv.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgv.RowTemplate.Height = 23
        Me.dgv.RowTemplate.ReadOnly = True
        Me.dgv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv.ShowButtonImage = Nothing
        Me.dgv.ShowButtonIndex = New Integer(-1) {}
        Me.dgv.ShowEditingIcon = False
        Me.dgv.Size = New System.Drawing.Size(860, 450)
        Me.dgv.TabIndex = 8
        '
        'K_IMG
        '
        Me.K_IMG.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.K_IMG.AutoSize = True
        Me.K_IMG.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.K_IMG.Location = New System.Drawing.Point(781, 43)
        Me.K_IMG.Name = "K_IMG"
        Me.K_IMG.Size = New System.Drawing.Size(91, 19)
        Me.K_IMG.TabIndex = 18
        Me.K_IMG.Text = "Show Image"
        Me.K_IMG.UseVisualStyleBackColor = True
        '
        'DIALOG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(884, 561)
        Me.Controls.Add(Me.K_IMG)
        Me.Controls.Add(Me.C_RANGE)
        Me.Controls.Add(Me.lblR)
        Me.Controls.Add(Me.L_T)
        Me.Controls.Add(Me.L_RANGE)
        Me.Controls.Add(Me.D_T)
        Me.Controls.Add(Me.D_F)
        Me.Controls.Add(Me.T_SV)
        Me.Controls.Add(Me.L_SB)
        Me.Controls.Add(Me.C_SB)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.btnN)
        Me.Controls.Add(Me.btnL)
        Me.Controls.Add(Me.btnF)
        Me.Controls.Add(Me.btnP)
        Me.Controls.Add(Me.txtR)
        Me.Controls.Add(Me.dgv)
        Me.Controls.Add(Me.B_ADD)
        Me.DoubleBuffered = True
        Me.Name = "DIALOG"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Finder"
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents dgv As CustomDataGridView
    Friend WithEvents C_SB As System.Windows.Forms.ComboBox
    Friend WithEvents L_SB As System.Windows.Forms.Label
    Friend WithEvents T_SV As System.Windows.Forms.TextBox
    Friend WithEvents D_F As System.Windows.Forms.DateTimePicker
    Friend WithEvents D_T As System.Windows.Forms.DateTimePicker
    Friend WithEvents L_RANGE As System.Windows.Forms.Label
    Friend WithEvents L_T As System.Windows.Forms.Label
    Friend WithEvents btnN As System.Windows.Forms.Button
    Friend WithEvents btnL As System.Windows.Forms.Button
    Friend WithEvents btnF As System.Windows.Forms.Button
    Friend WithEvents btnP As System.Windows.Forms.Button
    Friend WithEvents txtR As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblR As System.Windows.Forms.Label
    Friend WithEvents C_RANGE As System.Windows.Forms.ComboBox
    Friend WithEvents B_ADD As System.Windows.Forms.Button
    Friend WithEvents K_IMG As System.Windows.Forms.CheckBox
End Class
