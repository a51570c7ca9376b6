''' <summary>
''' Holds an address, port and DB name, all stored as strings.
''' </summary>
Public Class SocketAlertIP
    Public Property IP As String
    Public Property Port As String
    Public Property DB As String
End Class
