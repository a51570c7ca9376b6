' Stands in for the COM class Scripting.FileSystemObject that AMEHardware creates by its ProgId;
' GetDrive answers from the file system that holds the path.
Namespace Global.Scripting
    <Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        Public Function GetDrive(path As String) As Drive
            Return New Drive With {.IsReady = IO.Directory.Exists(path), .SerialNumber = System.Management.StatFs.FileSystemId(path)}
        End Function
    End Class

    Public Class Drive
        Public Property IsReady As Boolean
        Public Property SerialNumber As Integer
    End Class
End Namespace
