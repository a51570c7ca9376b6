''' <summary>
''' The start of the program. The user name comes from the first command-line argument (ADMIN when
''' none is given): a plain stand-in for the ERP's sign-in, which is not part of this repository.
''' The next two arguments, when given, are the alert server's address and port.
''' </summary>
Module Program
    Sub Main(args As String())
        ' SYSMAIN.exe /connection COMPANY SERVER PORT USER PASSWORD DATABASE writes AMEConnection.bin
        ' beside the exe with that one, default entry, and ends.
        If args.Length = 7 AndAlso args(0) = "/connection" Then
            Dim DT As New DataTable
            For i As Integer = 0 To 6 : DT.Columns.Add() : Next
            DT.Rows.Add(True, args(1), args(2), args(3), args(4), args(5), args(6))
            Call New AMEConnection().Serialize(DT)
            Return
        End If
        Application.EnableVisualStyles()
        Dim ComName As String = "lab_ame"
        If IO.File.Exists(IO.Path.Combine(Application.StartupPath, "AMEConnection.bin")) Then
            Dim Con As AMEConnection = New AMEConnection().Deserialize().Where(Function(c) c.SET_P1).FirstOrDefault
            If Not IsNothing(Con) Then
                ConString = Con.MyConnection()
                ComName = Con.SET_P2
            End If
        End If
        If Not CheckConnection(ConString) Then
            MsgBox("The database can't be reached.", MsgBoxStyle.Critical, AppMsg)
            Return
        End If
        UID = If(args.Length > 0, args(0), "ADMIN")
        MdiForm(If(args.Length > 1, args(1), ""), If(args.Length > 2, args(2), ""), ComName)
        Application.Run(F)
    End Sub
End Module
