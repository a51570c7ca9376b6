<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyButton_Text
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
        Me.MyPanel11 = New CustomClass.MyPanel1()
        Me.lbl = New System.Windows.Forms.Label()
        Me.MyPanel11.SuspendLayout()
        Me.SuspendLayout()
        '
        'MyPanel11
        '
        Me.MyPanel11.BackColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.MyPanel11.BorderColor = System.Drawing.Color.Transparent
        Me.MyPanel11.Controls.Add(Me.lbl)
        Me.MyPanel11.Curvature = 5
        Me.MyPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyPanel11.Location = New System.Drawing.Point(0, 0)
        Me.MyPanel11.Margin = New System.Windows.Forms.Padding(0)
        Me.MyPanel11.Name = "MyPanel11"
        Me.MyPanel11.OPACICTY = CType(100, Short)
        Me.MyPanel11.Size = New System.Drawing.Size(150, 150)
        Me.MyPanel11.TabIndex = 0
        '
        'lbl
        '
        Me.lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl.Location = New System.Drawing.Point(0, 0)
        Me.lbl.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(150, 150)
        Me.lbl.TabIndex = 0
        Me.lbl.Text = "Button"
        Me.lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MyButton_Text
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.MyPanel11)
        Me.Name = "MyButton_Text"
        Me.MyPanel11.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MyPanel11 As CustomClass.MyPanel1
    Friend WithEvents lbl As System.Windows.Forms.Label

End Class
