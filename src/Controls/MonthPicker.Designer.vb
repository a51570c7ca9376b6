Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MonthPicker
    Inherits System.Windows.Forms.UserControl

    ''' <summary> 
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary> 
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso (Not components Is Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Component Designer generated code"

    ''' <summary> 
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
Me.containerPanel = New CustomClass.Controls.DoubleBufferedPanel()
Me.headerPanel = New CustomClass.Controls.DoubleBufferedPanel()
Me.yearLabelPanel = New CustomClass.Controls.DoubleBufferedPanel()
Me.nextYearPanel = New CustomClass.Controls.DoubleBufferedPanel()
Me.previousYearPanel = New CustomClass.Controls.DoubleBufferedPanel()
Me.yearComboBox = New CustomClass.Controls.YearComboBox()
Me.headerPanel.SuspendLayout()
Me.SuspendLayout()
'
'containerPanel
'
Me.containerPanel.Dock = System.Windows.Forms.DockStyle.Fill
Me.containerPanel.Location = New System.Drawing.Point(0, 41)
Me.containerPanel.Name = "containerPanel"
Me.containerPanel.Size = New System.Drawing.Size(281, 124)
Me.containerPanel.TabIndex = 2
'
'headerPanel
'
Me.headerPanel.BackColor = System.Drawing.Color.Transparent
Me.headerPanel.Controls.Add(Me.yearLabelPanel)
Me.headerPanel.Controls.Add(Me.nextYearPanel)
Me.headerPanel.Controls.Add(Me.previousYearPanel)
Me.headerPanel.Controls.Add(Me.yearComboBox)
Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
Me.headerPanel.Location = New System.Drawing.Point(0, 0)
Me.headerPanel.Name = "headerPanel"
Me.headerPanel.Size = New System.Drawing.Size(281, 41)
Me.headerPanel.TabIndex = 1
'
'yearLabelPanel
'
Me.yearLabelPanel.BackColor = System.Drawing.Color.Transparent
Me.yearLabelPanel.Dock = System.Windows.Forms.DockStyle.Fill
Me.yearLabelPanel.Location = New System.Drawing.Point(25, 0)
Me.yearLabelPanel.Name = "yearLabelPanel"
Me.yearLabelPanel.Size = New System.Drawing.Size(231, 41)
Me.yearLabelPanel.TabIndex = 2
'
'nextYearPanel
'
Me.nextYearPanel.BackColor = System.Drawing.Color.Transparent
Me.nextYearPanel.Dock = System.Windows.Forms.DockStyle.Right
Me.nextYearPanel.Location = New System.Drawing.Point(256, 0)
Me.nextYearPanel.Name = "nextYearPanel"
Me.nextYearPanel.Size = New System.Drawing.Size(25, 41)
Me.nextYearPanel.TabIndex = 1
'
'previousYearPanel
'
Me.previousYearPanel.BackColor = System.Drawing.Color.Transparent
Me.previousYearPanel.Dock = System.Windows.Forms.DockStyle.Left
Me.previousYearPanel.Location = New System.Drawing.Point(0, 0)
Me.previousYearPanel.Name = "previousYearPanel"
Me.previousYearPanel.Size = New System.Drawing.Size(25, 41)
Me.previousYearPanel.TabIndex = 0
'
'yearComboBox
'
Me.yearComboBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
Me.yearComboBox.DropDownHeight = 120
Me.yearComboBox.FormattingEnabled = True
Me.yearComboBox.IntegralHeight = False
Me.yearComboBox.Location = New System.Drawing.Point(25, 20)
Me.yearComboBox.Name = "yearComboBox"
Me.yearComboBox.Size = New System.Drawing.Size(231, 21)
Me.yearComboBox.TabIndex = 0
'
'MonthPicker
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.Color.Transparent
Me.Controls.Add(Me.containerPanel)
Me.Controls.Add(Me.headerPanel)
Me.MinimumSize = New System.Drawing.Size(100, 100)
Me.Name = "MonthPicker"
Me.Size = New System.Drawing.Size(281, 165)
Me.headerPanel.ResumeLayout(False)
Me.ResumeLayout(False)

    End Sub
    Friend WithEvents headerPanel As DoubleBufferedPanel
    Friend WithEvents containerPanel As DoubleBufferedPanel
    Friend WithEvents nextYearPanel As DoubleBufferedPanel
    Friend WithEvents previousYearPanel As DoubleBufferedPanel
    Friend WithEvents yearLabelPanel As DoubleBufferedPanel
    Friend WithEvents yearComboBox As YearComboBox

#End Region

End Class
End Namespace
