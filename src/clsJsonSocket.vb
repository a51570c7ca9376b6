' Models socket JSON messages: a request carrying status, database name, user ID and a module
' list, plus a per-module result with amount, transaction ID and mac.
Imports Newtonsoft.Json
Public Class SocketData
    Public Property status As String
    Public Property dbName As String
    Public Property uID As String
    ''' <summary>
    ''' The JSON key "Module" fills subData.
    ''' </summary>
    <JsonProperty(PropertyName:="Module")>
    Public Property subData As List(Of SocketSubData)
End Class

Public Class SocketSubData
    Public Property modules As String
    Public Property sp As String
End Class
Public Class SocketResult
    Public Property modules As String
    Public Property amt As Int32
    Public Property tranid As String
    Public Property mac As String
End Class
