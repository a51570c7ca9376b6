Namespace Controls
''' <summary>
''' Provides a double buffered container panel control. 
''' This is necessary because other controls in a Panel will not render properly if double buffering is enabled at the Form level.
''' </summary>
Public Class DoubleBufferedPanel
    Inherits Panel

    Public Sub New()
        ' Turning this on in the constructor makes the panel draw through an off-screen buffer
        ' from its first paint.
        Me.DoubleBuffered = True
    End Sub

End Class
End Namespace
