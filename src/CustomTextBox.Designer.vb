<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomTextBox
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
    Public components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub InitializeComponent()
        Me.T_1 = New System.Windows.Forms.TextBox()
        Me.T_2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'T_1
        '
        Me.T_1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.T_1.Location = New System.Drawing.Point(0, 0)
        Me.T_1.Name = "T_1"
        Me.T_1.Size = New System.Drawing.Size(120, 23)
        Me.T_1.TabIndex = 0
        Me.T_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'T_2
        '
        Me.T_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.T_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.T_2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T_2.Location = New System.Drawing.Point(119, 0)
        Me.T_2.Name = "T_2"
        Me.T_2.Size = New System.Drawing.Size(41, 23)
        Me.T_2.TabIndex = 1
        Me.T_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CustomTextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.T_1)
        Me.Controls.Add(Me.T_2)
        Me.Name = "CustomTextBox"
        Me.Size = New System.Drawing.Size(160, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents T_1 As System.Windows.Forms.TextBox
    Public WithEvents T_2 As System.Windows.Forms.Label

End Class
