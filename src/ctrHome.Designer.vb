<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrHome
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
        Me.tbl = New CustomClass.MyTableLayoutPanel()
        Me.SuspendLayout()
        '
        'tbl
        '
        Me.tbl.ColumnCount = 1
        Me.tbl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbl.Location = New System.Drawing.Point(0, 0)
        Me.tbl.Margin = New System.Windows.Forms.Padding(0)
        Me.tbl.Name = "tbl"
        Me.tbl.RowCount = 1
        Me.tbl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tbl.Size = New System.Drawing.Size(636, 253)
        Me.tbl.TabIndex = 0
        '
        'ctrHome
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tbl)
        Me.DoubleBuffered = True
        Me.Name = "ctrHome"
        Me.Size = New System.Drawing.Size(636, 253)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbl As CustomClass.MyTableLayoutPanel

End Class
