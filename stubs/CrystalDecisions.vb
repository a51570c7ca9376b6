Namespace Global.CrystalDecisions.Windows.Forms
    Public Class CrystalReportViewer
        Inherits Control
        Public Property ReportSource As Object
    End Class
End Namespace
Namespace Global.CrystalDecisions.CrystalReports.Engine
    Public Class ReportDocument
        Public Sub Load(p As String)
        End Sub
    End Class
End Namespace
