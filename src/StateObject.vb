Imports System.Net.Sockets

''' <summary>
''' Receive state for one connection; buffer holds 6145 bytes, since VB array bounds are inclusive.
''' </summary>
Public Class StateObject
    ' Client socket.
    Public workSocket As Socket = Nothing
    ' Size of receive buffer.
    Public Const BufferSize As Integer = 1024 * 6
    ' Receive buffer.
    Public buffer(BufferSize) As Byte
    ' Received data string.
    Public sb As New Text.StringBuilder
End Class
