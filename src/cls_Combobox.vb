''' <summary>
''' Collects rows into od, whose columns the caller has set (POST makes column 0 Boolean first).
''' </summary>
Public Class cls_Combobox
    Public od As DataTable

    Public Sub G(ByVal R As DataRow)
        od.Rows.Add(R.ItemArray)
    End Sub
End Class
