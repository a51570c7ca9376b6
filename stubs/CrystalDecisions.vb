' Stand-in for the Crystal Reports engine and viewer (CrystalDecisions.*), which can't be had here.
' Only what CustomModule.AddParameter calls. A report file is plain text, one entry a line:
'   QUERY=<SQL with @name parameters>
'   PARAMETER=<name>
' The viewer runs the query on the report's connection with the applied values and shows its rows.
Imports MySql.Data.MySqlClient

Namespace Global.CrystalDecisions.Shared
    Public Class NameValuePair2
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class ParameterDiscreteValue
        Public Property Value As Object
    End Class

    Public Class ParameterValues
        Inherits List(Of ParameterDiscreteValue)
    End Class
End Namespace

Namespace Global.CrystalDecisions.CrystalReports.Engine
    Public Class ConnectionInfo
        Public ReadOnly Property LogonProperties As New List(Of CrystalDecisions.Shared.NameValuePair2) From {New CrystalDecisions.Shared.NameValuePair2 With {.Name = "Integrated Security", .Value = True}}
        Public Property ConnectionString As String

        Public Sub SetConnection(Server As String, Database As String, User As String, Password As String)
            Dim hp = Server.Split(":"c)
            Dim b As New MySqlConnectionStringBuilder With {.Server = hp(0), .Database = Database, .UserID = User, .Password = Password}
            If hp.Length > 1 Then b.Port = CUInt(hp(1))
            ConnectionString = b.ConnectionString
        End Sub
    End Class

    Public Class ParameterFieldDefinition
        Public Property Name As String
        Public Property CurrentValues As New CrystalDecisions.Shared.ParameterValues

        ' The values are copied, as the engine does: AddParameter reuses one discrete value object.
        Public Sub ApplyCurrentValues(Values As CrystalDecisions.Shared.ParameterValues)
            CurrentValues = New CrystalDecisions.Shared.ParameterValues
            CurrentValues.AddRange(Values.Select(Function(v) New CrystalDecisions.Shared.ParameterDiscreteValue With {.Value = v.Value}))
        End Sub
    End Class

    Public Class ParameterFieldDefinitions
        Inherits List(Of ParameterFieldDefinition)

        Default Public Overloads ReadOnly Property Item(Name As String) As ParameterFieldDefinition
            Get
                Dim p = Me.FirstOrDefault(Function(x) x.Name = Name)
                If p Is Nothing Then Throw New ArgumentException("The report has no parameter " & Name & ".")
                Return p
            End Get
        End Property
    End Class

    Public Class DataDefinition
        Public ReadOnly Property ParameterFields As New ParameterFieldDefinitions
    End Class

    Public Class ReportDocument
        Public ReadOnly Property DataSourceConnections As New List(Of ConnectionInfo)
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public Property Query As String

        Public Sub Load(FileName As String)
            DataSourceConnections.Clear()
            DataDefinition.ParameterFields.Clear()
            For Each l In IO.File.ReadAllLines(FileName)
                Dim i = l.IndexOf("="c)
                If i < 0 Then Continue For
                Select Case l.Substring(0, i).Trim.ToUpper
                    Case "QUERY" : Query = l.Substring(i + 1) : DataSourceConnections.Add(New ConnectionInfo)
                    Case "PARAMETER" : DataDefinition.ParameterFields.Add(New ParameterFieldDefinition With {.Name = l.Substring(i + 1).Trim})
                End Select
            Next
        End Sub

        ''' <summary>
        ''' This stub only opens the first connection, where Crystal Reports' VerifyDatabase checks
        ''' the report's tables against the database; with no QUERY line the list is empty and this
        ''' throws.
        ''' </summary>
        Public Sub VerifyDatabase()
            Using c As New MySqlConnection(DataSourceConnections(0).ConnectionString)
                c.Open()
            End Using
        End Sub

        ''' <summary>The query's rows for the applied parameter values.</summary>
        Public Function GetData() As DataTable
            Dim dt As New DataTable
            Using c As New MySqlConnection(DataSourceConnections(0).ConnectionString), cmd As New MySqlCommand(Query, c)
                For Each p In DataDefinition.ParameterFields
                    ' Only each parameter's first value is sent, DBNull if none; Crystal Reports
                    ' uses every value of a multi-value parameter.
                    cmd.Parameters.AddWithValue("@" & p.Name, If(p.CurrentValues.Count > 0, p.CurrentValues(0).Value, DBNull.Value))
                Next
                Using da As New MySqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function
    End Class
End Namespace

Namespace Global.CrystalDecisions.Windows.Forms
    Public Class CrystalReportViewer
        Inherits UserControl
        Public ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Public Property ReportSource As Object

        Public Sub New()
            Controls.Add(Grid)
        End Sub

        Public Overrides Sub Refresh()
            ' Any other ReportSource leaves the grid unchanged here; the Crystal viewer also
            ' accepts a report file path.
            If TypeOf ReportSource Is CrystalDecisions.CrystalReports.Engine.ReportDocument Then Grid.DataSource = CType(ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument).GetData()
            MyBase.Refresh()
        End Sub
    End Class
End Namespace
