''' <summary>
''' Collects rows into Table, whose columns the caller has set (POST makes column 0 Boolean first).
''' </summary>
Public Class cls_Combobox
    Public Table As DataTable

    Public Sub AddRow(ByVal R As DataRow)
        Table.Rows.Add(R.ItemArray)
    End Sub
End Class
