''' <summary>
''' Table layout panel whose only change is enabling double buffering.
''' </summary>
Public Class MyTableLayoutPanel
    Inherits TableLayoutPanel
    Public Sub New()
        MyBase.New
        Me.DoubleBuffered = True
    End Sub

End Class
