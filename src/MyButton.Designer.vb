<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyButton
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyButton))
        Me.MyPanel11 = New CustomClass.MyPanel1()
        Me.pb = New System.Windows.Forms.PictureBox()
        Me.MyPanel11.SuspendLayout()
        CType(Me.pb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MyPanel11
        '
        Me.MyPanel11.BackColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.MyPanel11.BorderColor = System.Drawing.Color.Transparent
        Me.MyPanel11.Controls.Add(Me.pb)
        Me.MyPanel11.Curvature = 5
        Me.MyPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyPanel11.Location = New System.Drawing.Point(0, 0)
        Me.MyPanel11.Margin = New System.Windows.Forms.Padding(0)
        Me.MyPanel11.Name = "MyPanel11"
        Me.MyPanel11.Size = New System.Drawing.Size(150, 150)
        Me.MyPanel11.TabIndex = 0
        '
        'pb
        '
        Me.pb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pb.Image = CType(resources.GetObject("pb.Image"), System.Drawing.Image)
        Me.pb.Location = New System.Drawing.Point(0, 0)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(150, 150)
        Me.pb.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pb.TabIndex = 0
        Me.pb.TabStop = False
        '
        'MyButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.MyPanel11)
        Me.Name = "MyButton"
        Me.MyPanel11.ResumeLayout(False)
        CType(Me.pb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MyPanel11 As CustomClass.MyPanel1
    Friend WithEvents pb As System.Windows.Forms.PictureBox

End Class
