Namespace Global.SYSMAIN
    Public Class SYS_MAIN
        Inherits Form
        Public Sub New(IP As String, Port As String)
            IsMdiContainer = True
        End Sub
        Public Sub AddToOpenWindows(Name As String, Text As String, Tag As String)
        End Sub
    End Class
End Namespace
