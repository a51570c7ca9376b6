<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrTreeItem
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.plLeft = New System.Windows.Forms.Panel()
        Me.pbLeft = New System.Windows.Forms.PictureBox()
        Me.plRight = New System.Windows.Forms.Panel()
        Me.pbRight = New System.Windows.Forms.PictureBox()
        Me.lblText = New System.Windows.Forms.Label()
        Me.ch = New System.Windows.Forms.CheckBox()
        Me.plMiddle = New System.Windows.Forms.Panel()
        Me.L_NUM = New System.Windows.Forms.Label()
        Me.plLeft.SuspendLayout()
        CType(Me.pbLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.plRight.SuspendLayout()
        CType(Me.pbRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.plMiddle.SuspendLayout()
        Me.SuspendLayout()
        '
        'plLeft
        '
        Me.plLeft.BackColor = System.Drawing.Color.Transparent
        Me.plLeft.Controls.Add(Me.pbLeft)
        Me.plLeft.Cursor = System.Windows.Forms.Cursors.Hand
        Me.plLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.plLeft.Location = New System.Drawing.Point(5, 0)
        Me.plLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.plLeft.Name = "plLeft"
        Me.plLeft.Size = New System.Drawing.Size(30, 30)
        Me.plLeft.TabIndex = 0
        Me.plLeft.Visible = False
        '
        'pbLeft
        '
        Me.pbLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pbLeft.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbLeft.Location = New System.Drawing.Point(0, 0)
        Me.pbLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.pbLeft.Name = "pbLeft"
        Me.pbLeft.Size = New System.Drawing.Size(30, 30)
        Me.pbLeft.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbLeft.TabIndex = 0
        Me.pbLeft.TabStop = False
        '
        'plRight
        '
        Me.plRight.BackColor = System.Drawing.Color.Transparent
        Me.plRight.Controls.Add(Me.pbRight)
        Me.plRight.Cursor = System.Windows.Forms.Cursors.Hand
        Me.plRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.plRight.Location = New System.Drawing.Point(125, 0)
        Me.plRight.Margin = New System.Windows.Forms.Padding(0)
        Me.plRight.Name = "plRight"
        Me.plRight.Size = New System.Drawing.Size(30, 30)
        Me.plRight.TabIndex = 1
        Me.plRight.Visible = False
        '
        'pbRight
        '
        Me.pbRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pbRight.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbRight.Location = New System.Drawing.Point(0, 0)
        Me.pbRight.Margin = New System.Windows.Forms.Padding(0)
        Me.pbRight.Name = "pbRight"
        Me.pbRight.Size = New System.Drawing.Size(30, 30)
        Me.pbRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbRight.TabIndex = 0
        Me.pbRight.TabStop = False
        '
        'lblText
        '
        Me.lblText.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblText.Location = New System.Drawing.Point(0, 0)
        Me.lblText.Margin = New System.Windows.Forms.Padding(0)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(40, 30)
        Me.lblText.TabIndex = 2
        Me.lblText.Text = "Item"
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ch
        '
        Me.ch.AutoSize = True
        Me.ch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ch.Dock = System.Windows.Forms.DockStyle.Right
        Me.ch.Location = New System.Drawing.Point(155, 0)
        Me.ch.Name = "ch"
        Me.ch.Size = New System.Drawing.Size(15, 30)
        Me.ch.TabIndex = 3
        Me.ch.UseVisualStyleBackColor = True
        '
        'plMiddle
        '
        Me.plMiddle.BackColor = System.Drawing.Color.Transparent
        Me.plMiddle.Controls.Add(Me.lblText)
        Me.plMiddle.Controls.Add(Me.L_NUM)
        Me.plMiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plMiddle.Location = New System.Drawing.Point(35, 0)
        Me.plMiddle.Margin = New System.Windows.Forms.Padding(0)
        Me.plMiddle.Name = "plMiddle"
        Me.plMiddle.Size = New System.Drawing.Size(90, 30)
        Me.plMiddle.TabIndex = 4
        '
        'L_NUM
        '
        Me.L_NUM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.L_NUM.Cursor = System.Windows.Forms.Cursors.Hand
        Me.L_NUM.Dock = System.Windows.Forms.DockStyle.Right
        Me.L_NUM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_NUM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(159, Byte), Integer))
        Me.L_NUM.Location = New System.Drawing.Point(40, 0)
        Me.L_NUM.Margin = New System.Windows.Forms.Padding(0)
        Me.L_NUM.Name = "L_NUM"
        Me.L_NUM.Size = New System.Drawing.Size(50, 30)
        Me.L_NUM.TabIndex = 3
        Me.L_NUM.Text = "99+"
        Me.L_NUM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ctrTreeItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.plMiddle)
        Me.Controls.Add(Me.plRight)
        Me.Controls.Add(Me.ch)
        Me.Controls.Add(Me.plLeft)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ctrTreeItem"
        Me.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Size = New System.Drawing.Size(170, 30)
        Me.plLeft.ResumeLayout(False)
        CType(Me.pbLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.plRight.ResumeLayout(False)
        CType(Me.pbRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.plMiddle.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents plLeft As System.Windows.Forms.Panel
    Friend WithEvents plRight As System.Windows.Forms.Panel
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents pbLeft As System.Windows.Forms.PictureBox
    Friend WithEvents pbRight As System.Windows.Forms.PictureBox
    Friend WithEvents ch As System.Windows.Forms.CheckBox
    Friend WithEvents plMiddle As System.Windows.Forms.Panel
    Public WithEvents L_NUM As System.Windows.Forms.Label

End Class
