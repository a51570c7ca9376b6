Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json.Linq

Public Class AlertTests

    ' A loopback server for one client; answer gets the accepted socket.
    Private Shared Function Server(answer As Action(Of Socket)) As Integer
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint once
        ' Start has run.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        ' Accepting runs on a pool thread so the port can be returned before a client connects;
        ' the listener stops after its one client is answered.
        Task.Run(Sub()
                     answer(l.AcceptSocket())
                     l.Stop()
                 End Sub)
        Return CType(l.LocalEndpoint, IPEndPoint).Port
    End Function

    ''' <summary>
    ''' Polls up to 50 times with Pump(100) between tries and returns quietly when they run out, so
    ''' the caller still has to assert the condition.
    ''' </summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean))
        For i = 1 To 50
            If done() Then Exit Sub
            Pump(100)
        Next
    End Sub

    <Fact>
    Public Sub SysMain_ShowsTheReminderCountOfTheAlertServer_AndWorksOnWithoutIt()
        UID = "ADMIN"
        ' The expected text is the first cell of the reminder procedure's first table, for the UID
        ' just set.
        Dim expected = GetProcedure("AME_PRO_ALERT_REM", "P1", UID).Tables(0).Rows(0)(0).ToString()
        Dim server = AlertServer.Listen(0)
        Dim port = CType(server.LocalEndpoint, IPEndPoint).Port
        MdiForm("127.0.0.1", port, "Test Co")
        Try
            ' Waiting for any text keeps the assert from running before the server's answer
            ' reaches the label.
            WaitFor(Function() MyLabelReminder.Text <> "")
            Assert.Equal(expected, MyLabelReminder.Text)
        Finally
            F.Close()
            server.Stop()
        End Try
        ' The same port is used with the server stopped: the form must still open and leave the
        ' label empty.
        MdiForm("127.0.0.1", port, "Test Co")
        Pump(500)
        Assert.True(F.Visible)
        Assert.Equal("", MyLabelReminder.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub ClientSocket_SendsSocketDataAndRaisesEachSocketResult_AlsoSplitOrJoinedInReads()
        Dim got As String = Nothing
        ' Encoding.Unicode gives two bytes per character, so a split at byte 20 falls between
        ' characters and a split at byte 21 falls inside one.
        Dim answer = Encoding.Unicode.GetBytes("{""modules"":""REM"",""amt"":7,""tranid"":""1"",""mac"":""M""}")
        Dim port = Server(Sub(s)
                              Dim buf(6143) As Byte
                              got = Encoding.Unicode.GetString(buf, 0, s.Receive(buf))
                              ' Five answers go out in all: one whole, one split at 20, one split
                              ' at 21, and two joined in one send.
                              s.Send(answer)
                              Thread.Sleep(300)
                              s.Send(answer, 0, 20, SocketFlags.None)
                              Thread.Sleep(300)
                              s.Send(answer, 20, answer.Length - 20, SocketFlags.None)
                              ' A read that ends inside a character, then two answers in one read.
                              Thread.Sleep(300)
                              s.Send(answer, 0, 21, SocketFlags.None)
                              Thread.Sleep(300)
                              s.Send(answer, 21, answer.Length - 21, SocketFlags.None)
                              Thread.Sleep(300)
                              s.Send(answer.Concat(answer).ToArray())
                              Thread.Sleep(2000)
                              s.Close()
                          End Sub)
        Dim results As New List(Of SocketResult)
        Dim cs As New ClientSocket("127.0.0.1", port)
        AddHandler cs.RecieveData, Sub(r, e) results.Add(r)
        cs.Send(New SocketData With {.status = "Login", .dbName = "lab_ame", .uID = "ADMIN", .subData = New List(Of SocketSubData) From {New SocketSubData With {.modules = "REM", .sp = "SP"}}})
        WaitFor(Function() results.Count = 5)
        ' The request carries the sub-data under the key Module, whose first entry holds sp.
        Assert.Equal("SP", JObject.Parse(got)("Module")(0)("sp").ToString())
        Assert.Equal({7, 7, 7, 7, 7}, results.Select(Function(r) r.amt))
    End Sub

    <Fact>
    Public Sub ClientSocket_RaisesConnectionFailWhenTheServerIsGone()
        ' The server closes the accepted socket at once, so Send meets a closed connection, and
        ' the event must be raised before Send returns.
        Dim port = Server(Sub(s) s.Close())
        Dim cs As New ClientSocket("127.0.0.1", port)
        Dim failed = False
        AddHandler cs.ConnectionFail, Sub(s, e) failed = True
        Thread.Sleep(500)
        cs.Send(New SocketData)
        Assert.True(failed)
    End Sub

    <Fact>
    Public Sub AMEHardware_GivesFiveNonEmptyStableIds()
        Dim h As New AMEHardware
        Dim ids = Function() {h.GetProcessorId(), h.GetMACAddress(), h.GetVolumeSerial(), h.GetDriveSerialNumber(), h.GetMotherBoardID()}
        Dim first = ids()
        Assert.All(first, Sub(v) Assert.NotEmpty(v))
        Assert.Equal(first, ids())
    End Sub

    <Fact>
    Public Sub AMEConnection_WritesTheFileEncryptedAndReadsItBack()
        Dim dt As New DataTable
        For i = 0 To 6 : dt.Columns.Add() : Next
        ' The columns are read by position: the first becomes SET_P1 and the rest build the
        ' connection string, with the empty password written as pwd=''.
        dt.Rows.Add(True, "Local", "127.0.0.1", "3306", "root", "", "lab_ame")
        Dim file = Application.StartupPath & "\AMEConnection.bin"
        Try
            Call New AMEConnection().Serialize(dt)
            ' The database name must not appear as plain text in the written file.
            Assert.DoesNotContain("lab_ame", IO.File.ReadAllText(file))
            Dim c = New AMEConnection().Deserialize().Single()
            Assert.True(c.SET_P1)
            Assert.StartsWith("server=127.0.0.1;port=3306;uid=root;pwd='';database=lab_ame;", c.MyConnection())
        Finally
            IO.File.Delete(file)
        End Try
        ' Text that cannot be decrypted gives the text 0 rather than an exception.
        Assert.Equal("0", New AMESecurity().MyDec("damaged"))
    End Sub

    <Fact>
    Public Sub JsonTool_ReadsTables_DeserializeObjectGivesNothingOnBadJson()
        Dim j As New JsonTool
        Assert.Equal("x", j.DeserializeObject("{""t"":[{""a"":""x""}]}").Tables("t").Rows(0)("a"))
        ' Integers come back as Long, hence 1L.
        Assert.Equal(1L, j.JsonToDataTable("[{""a"":1}]").Rows(0)("a"))
        ' On bad JSON, DeserializeObject gives Nothing, while JsonToDataTable lets the Json.NET
        ' exception through.
        Assert.Null(j.DeserializeObject("{bad"))
        Assert.ThrowsAny(Of Newtonsoft.Json.JsonException)(Function() j.JsonToDataTable("[{bad"))
    End Sub
End Class
