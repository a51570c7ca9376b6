' Stands in for the report screens of the Rep1 module that GL_JE opens (RPT_JE): the journal entry
' report File\RPT\RPT_JE.rpt filled through CustomModule.AddParameter with the entry id, module and
' currency in Param, shown in the Crystal Reports viewer stand-in.
Imports CustomClass.CustomModule
Namespace Global.Rep1
    Public Class RPT_JE
        Inherits Form
        Public Param As New ArrayList
        Public CRV As New CrystalDecisions.Windows.Forms.CrystalReportViewer With {.Dock = DockStyle.Fill}

        Sub New()
            Size = New Size(800, 500)
            Controls.Add(CRV)
        End Sub

        Private Sub RPT_JE_Load(sender As Object, e As EventArgs) Handles Me.Load
            Try
                AddParameter(CRV, New CrystalDecisions.CrystalReports.Engine.ReportDocument, Application.StartupPath & "\File\RPT\RPT_JE.rpt", Param, {"P1", "P2", "P3"})
            Catch ex As Exception
                Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
                BeginInvoke(New MethodInvoker(AddressOf Close))
            End Try
        End Sub
    End Class
End Namespace
