' Stands in for the alert server that ClientSocket talks to: a loopback TCP server speaking the same
' UTF-16 JSON both ways. For each SocketSubData of a SocketData it calls the named procedure in
' dbName for uID on the local MariaDB and answers a SocketResult (modules, amt from the procedure,
' tranid, the mac of this machine). Start: mono AlertServer.exe [port]   (default 9300)
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports CustomClass
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json

Public Module AlertServer
    Sub Main(args As String())
        Dim l = Listen(If(args.Length > 0, CInt(args(0)), 9300))
        Console.WriteLine("Alert server listening on " & l.LocalEndpoint.ToString())
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Serves each client on its own thread until the listener is stopped.
    ''' </summary>
    Public Function Listen(port As Integer) As TcpListener
        Dim l As New TcpListener(IPAddress.Loopback, port)
        l.Start()
        Dim t As New Thread(Sub()
                                Try
                                    Do
                                        Dim c = l.AcceptTcpClient()
                                        Dim w As New Thread(Sub()
                                                                Try
                                                                    Serve(c)
                                                                Catch ex As Exception
                                                                    Console.WriteLine(ex.Message)
                                                                End Try
                                                            End Sub) With {.IsBackground = True}
                                        w.Start()
                                    Loop
                                Catch ex As SocketException
                                End Try
                            End Sub) With {.IsBackground = True}
        t.Start()
        Return l
    End Function

    Private Sub Serve(c As TcpClient)
        Using c
            Dim s = c.GetStream(), buf(6143) As Byte, sb As New StringBuilder
            Do
                Dim n = s.Read(buf, 0, buf.Length)
                If n = 0 Then Exit Do
                sb.Append(Encoding.Unicode.GetString(buf, 0, n))
                Dim data As SocketData
                Try
                    data = JsonConvert.DeserializeObject(Of SocketData)(sb.ToString())
                Catch ex As Exception
                    ' Not the whole message yet: wait for the next read.
                    Continue Do
                End Try
                sb.Clear()
                For Each sd In data.subData
                    Dim r As New SocketResult With {.modules = sd.modules, .tranid = Guid.NewGuid().ToString("N"), .mac = New AMEHardware().GetMACAddress()}
                    Using con As New MySqlConnection("server=127.0.0.1;port=3306;uid=root;pwd='';database=" & data.dbName), cmd As New MySqlCommand(sd.sp, con)
                        cmd.CommandType = CommandType.StoredProcedure
                        cmd.Parameters.AddWithValue("P1", data.uID)
                        con.Open()
                        r.amt = CInt(cmd.ExecuteScalar())
                    End Using
                    Dim b = Encoding.Unicode.GetBytes(JsonConvert.SerializeObject(r))
                    s.Write(b, 0, b.Length)
                Next
            Loop
        End Using
    End Sub
End Module
