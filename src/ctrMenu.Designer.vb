<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrMenu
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
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.plMenu = New System.Windows.Forms.Panel()
        Me.lblBorderIn = New System.Windows.Forms.Label()
        Me.lblBorderTop = New System.Windows.Forms.Label()
        Me.lblBorderButtom = New System.Windows.Forms.Label()
        Me.lblBorderRight = New System.Windows.Forms.Label()
        Me.lblBorderLeft = New System.Windows.Forms.Label()
        Me.plMenuDetail = New System.Windows.Forms.Panel()
        Me.plMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeader.Font = New System.Drawing.Font("Segoe UI Emoji", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(20, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(688, 40)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "Label1"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'plMenu
        '
        Me.plMenu.BackColor = System.Drawing.Color.Transparent
        Me.plMenu.Controls.Add(Me.plMenuDetail)
        Me.plMenu.Controls.Add(Me.lblBorderIn)
        Me.plMenu.Controls.Add(Me.lblHeader)
        Me.plMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plMenu.Location = New System.Drawing.Point(1, 1)
        Me.plMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.plMenu.Name = "plMenu"
        Me.plMenu.Padding = New System.Windows.Forms.Padding(20, 0, 20, 0)
        Me.plMenu.Size = New System.Drawing.Size(728, 148)
        Me.plMenu.TabIndex = 2
        '
        'lblBorderIn
        '
        Me.lblBorderIn.BackColor = System.Drawing.Color.Black
        Me.lblBorderIn.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBorderIn.Location = New System.Drawing.Point(20, 40)
        Me.lblBorderIn.Name = "lblBorderIn"
        Me.lblBorderIn.Size = New System.Drawing.Size(688, 1)
        Me.lblBorderIn.TabIndex = 1
        '
        'lblBorderTop
        '
        Me.lblBorderTop.BackColor = System.Drawing.Color.Black
        Me.lblBorderTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblBorderTop.Location = New System.Drawing.Point(0, 0)
        Me.lblBorderTop.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBorderTop.Name = "lblBorderTop"
        Me.lblBorderTop.Size = New System.Drawing.Size(730, 1)
        Me.lblBorderTop.TabIndex = 3
        '
        'lblBorderButtom
        '
        Me.lblBorderButtom.BackColor = System.Drawing.Color.Black
        Me.lblBorderButtom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblBorderButtom.Location = New System.Drawing.Point(0, 149)
        Me.lblBorderButtom.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBorderButtom.Name = "lblBorderButtom"
        Me.lblBorderButtom.Size = New System.Drawing.Size(730, 1)
        Me.lblBorderButtom.TabIndex = 4
        '
        'lblBorderRight
        '
        Me.lblBorderRight.BackColor = System.Drawing.Color.Black
        Me.lblBorderRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblBorderRight.Location = New System.Drawing.Point(729, 1)
        Me.lblBorderRight.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBorderRight.Name = "lblBorderRight"
        Me.lblBorderRight.Size = New System.Drawing.Size(1, 148)
        Me.lblBorderRight.TabIndex = 5
        '
        'lblBorderLeft
        '
        Me.lblBorderLeft.BackColor = System.Drawing.Color.Black
        Me.lblBorderLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblBorderLeft.Location = New System.Drawing.Point(0, 1)
        Me.lblBorderLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBorderLeft.Name = "lblBorderLeft"
        Me.lblBorderLeft.Size = New System.Drawing.Size(1, 148)
        Me.lblBorderLeft.TabIndex = 6
        '
        'plMenuDetail
        '
        Me.plMenuDetail.BackColor = System.Drawing.Color.Transparent
        Me.plMenuDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plMenuDetail.Location = New System.Drawing.Point(20, 41)
        Me.plMenuDetail.Margin = New System.Windows.Forms.Padding(0)
        Me.plMenuDetail.Name = "plMenuDetail"
        Me.plMenuDetail.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.plMenuDetail.Size = New System.Drawing.Size(688, 107)
        Me.plMenuDetail.TabIndex = 2
        '
        'ctrMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.plMenu)
        Me.Controls.Add(Me.lblBorderLeft)
        Me.Controls.Add(Me.lblBorderRight)
        Me.Controls.Add(Me.lblBorderButtom)
        Me.Controls.Add(Me.lblBorderTop)
        Me.Name = "ctrMenu"
        Me.Size = New System.Drawing.Size(730, 150)
        Me.plMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents plMenu As System.Windows.Forms.Panel
    Friend WithEvents lblBorderTop As System.Windows.Forms.Label
    Friend WithEvents lblBorderButtom As System.Windows.Forms.Label
    Friend WithEvents lblBorderRight As System.Windows.Forms.Label
    Friend WithEvents lblBorderLeft As System.Windows.Forms.Label
    Friend WithEvents lblBorderIn As System.Windows.Forms.Label
    Friend WithEvents plMenuDetail As System.Windows.Forms.Panel

End Class
