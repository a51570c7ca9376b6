' Turns JSON text into ADO.NET DataSet or DataTable objects with Newtonsoft.Json.
Imports Newtonsoft.Json

Public Class JsonTool
    Function DeserializeObject(ByVal json As String) As DataSet
        Try
            Return JsonConvert.DeserializeObject(Of DataSet)(json)
        Catch ex As Exception
            ' Any parse failure returns Nothing instead of throwing, so callers must check for it.
            Return Nothing
        End Try
    End Function

    Function JsonToDataTable(ByVal json As Object) As DataTable
        ' Parse errors here reach the caller, unlike DeserializeObject.
        Return JsonConvert.DeserializeObject(Of DataTable)(CStr(json))
    End Function
End Class
