<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyTree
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
        Me.TBL = New CustomClass.MyTableLayoutPanel()
        Me.SuspendLayout()
        '
        'TBL
        '
        Me.TBL.AutoScroll = True
        Me.TBL.ColumnCount = 1
        Me.TBL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TBL.Location = New System.Drawing.Point(0, 0)
        Me.TBL.Margin = New System.Windows.Forms.Padding(0)
        Me.TBL.Name = "TBL"
        Me.TBL.RowCount = 1
        Me.TBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TBL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TBL.Size = New System.Drawing.Size(150, 150)
        Me.TBL.TabIndex = 0
        '
        'MyTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TBL)
        Me.Name = "MyTree"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TBL As MyTableLayoutPanel

End Class
