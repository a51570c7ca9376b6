' Declares the shared enumerations, builds one entry row per user-defined field on a flow panel,
' runs a TCP client that exchanges JSON messages with a server, and exposes the resource and
' settings singletons. AddField reads a DataRow's int_id, var_name, var_type and var_par_type to
' choose the row's controls, and names each control with an int_id suffix. ClientSocket connects
' in its constructor and blocks until the connect callback signals it. It then keeps one receive
' pending at a time, decodes each read, splits the text into whole top-level JSON objects and
' raises each one as RecieveData. Send serializes a SocketData and raises ConnectionFail when the
' socket no longer looks connected.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Partial Public Module CustomModule
#Region "Enums"
    ''' <summary>
    ''' Members without explicit values number from 0 in declaration order, so inserting or
    ''' reordering a member shifts the value of every member after it wherever those numbers are
    ''' stored or compared.
    ''' </summary>
    Public Enum MSG_TYPE
        ERR
        INF
        QUE
        WAR
    End Enum
    Public Enum MSG_KEY
        INF_INS
        INF_DEL
        INF_UPD
        INF_POS
        INF_SUC
        QUE_DEL
        QUE_POS
        QUE_POS_REV
        QUE_POS_DEL
        ERR_EXC
        WAR_EXIST
        WAR_INVALID
        WAR_NOT_FOU
        WAR_PMT
        WAR_PMT_APP
        WAR_PMT_DATE
        WAR_BLANK
        WAR_BLANK_CODE
        WAR_BLANK_DESC
        WAR_INUSE
        WAR_PER
        WAR_LOCK_PERIOD
        STATUS
        ZERO_AMT
        WAR_BLANK_OPT
    End Enum

    ''' <summary>
    ''' Stored as a signed byte, so the type allows at most 128 non-negative members.
    ''' </summary>
    Public Enum Enum_People As SByte
        VEN
        CUS
        CASH
    End Enum

    Public Enum ColumnType
        CheckBox
        ComboBox
        DateTimePicker
    End Enum

    ''' <summary>
    ''' Shares member names with ActionType but not their values: Permission.POST is 4 while
    ''' ActionType.POST is 3, so convert between the two by name, never by number.
    ''' </summary>
    Public Enum Permission
        VIEW
        ADD
        EDIT
        DELETE
        POST
        REPOST
        DELETE_POSTED
        PRINT
        IMPORT
        EXPORT
    End Enum

    ''' <summary>
    ''' Many names repeat ModuleType with different values: OFFSET.AP_PR is 5 (after the five MT_
    ''' members) but ModuleType.AP_PR is 0, so a numeric cast between the two enums lands on the
    ''' wrong member.
    ''' </summary>
    Public Enum OFFSET
        MT_EMP
        MT_VEN
        MT_CUS
        MT_ITE
        MT_ACC
        AP_PR
        AP_PO
        AP_IN
        AP_RET
        AP_DN
        AP_PY
        AP_RF
        AR_QUO
        AR_SO
        AR_IN
        AR_IN_TC
        AR_IN_ODD
        AR_RET
        AR_CN
        AR_DN
        AR_SM
        AR_PY
        AR_RF
        IC_TF
        IC_IU
        IC_ICUOM
        IC_IP
        IC_IA
        IC_IA_LIS
        CB_CAR
        CB_CAC
        GL_JE
        REFUND
        POS_AR_IN
        MT_ITE_GRO
        MT_CUS_GRO
        MT_VEN_GRO
        POS_CARD
        POS_CARD_TYPE
        JC_JOB
        POS_CARD_TRAN
        MT_ITE_MAIN
        IC_IU_TEM
        JC_JOB_TEM
        POS_SHIFT
        FA_ITE_FA
        FA_ITE_FA_GRO
        CT_VEN_PO
    End Enum

    Public Enum ModuleType
        AP_PR
        AP_PO
        AP_IN
        AP_RET
        AP_DN
        AP_PY
        AP_RF
        AR_QUO
        AR_SO
        AR_IN
        AR_RET
        AR_CN
        AR_PY
        AR_RF
        AR_PY_SD
        IC_TF
        IC_IU
        IC_ICUOM
        IC_IP
        IC_IA
        IC_IA_LIS
        CB_CAR
        CB_CAC
        GL_JE
        MT_HOL
        MT_CUR
        MT_LOC
        MT_UOM
        MT_CLA
        MT_PRI_COD
        MT_ACC
        MT_ITE
        MT_ITE_GRO
        MT_VEN
        MT_VEN_GRO
        MT_CUS
        MT_CUS_GRO
        MT_CUS_ZONE
        MT_EMP
        MT_EMP_GRO
        MT_PENALTY
        FL_USER
        FL_USER_CHA_PWD
        FL_USER_PER
        FL_USER_PRO
        FL_USER_PRO_PRI
        MT_OPT
        POS_AR_IN
        POS_PMT_MET
        POS_CARD
        POS_CARD_TYPE
        POS_OTL_GRO
        POS_OTL
        POS_ITE_OTL
        JC_JOB
        POS_CARD_TRAN
        SCH_TERM_TYPE
        SCH_TERM
        SCH_SESSION
        SCH_PROG_TYPE
        SCH_CLASS
        SCH_GRADE
        MT_ITE_MAIN
        IC_IU_TEM
        JC_JOB_TEM
        POS_SHIFT
        FA_ITE_FA
        POS_LOC_ITE
        MT_DEL_ZONE
        FA_ITE_FA_GRO
        CT_VEN_PO
    End Enum

    Public Enum FrmRep
        FRM
        REP
    End Enum
    Public Enum MoveType
        MOVE_F
        MOVE_P
        MOVE_N
        MOVE_L
    End Enum

    Public Enum MyOperator
        EqualZero
        BigThanOne
    End Enum

    Public Enum ActionType
        INSERT
        DELETE
        UPDATE
        POST
        REPOST
        DELETE_POSTED
        CHANGE_KEY
    End Enum

    Public Enum FIELD_FORM
        MT_ITE
        MT_EMP
        MT_CUS
        MT_VEN
    End Enum

    Public Enum OPT_CTRL_KEYPRESS As SByte
        T_LIST
        T_CUS
        T_EMP
        T_ITE
        T_VEN
    End Enum

    ''' <summary>
    ''' Values start at 1, so a zero or default value of this type matches none of the members.
    ''' </summary>
    Public Enum _SelectionType
        FullSelected = 1
        TextSelected = 2
        None = 3
    End Enum

#End Region

End Module

#Region "Optional field rows"

Partial Public Module CustomModule
    Partial Friend Class FieldForm
        Partial Friend Class FieldPanel
            ''' <summary>
            ''' Every row AddField builds is appended here, so rows appear in the order of the
            ''' calls.
            ''' </summary>
            Public FP As FlowLayoutPanel
            ''' <summary>
            ''' Only Owner.Tab.Width is read here, to size each row.
            ''' </summary>
            Public Owner As CustomModule.FieldForm

            ''' <summary>
            ''' Adds one labelled entry row to FP for a user-defined field described by r.
            ''' Control names end in int_id, so int_id must be unique per panel or lookups by
            ''' name collide.
            ''' </summary>
            Sub AddField(ByVal r As DataRow)
                Dim p As New Panel
                With p
                    .Padding = New Padding(0, 0, 0, 0)
                    .Margin = New Padding(0, 1, 0, 0)
                    ' The row is two widths of Owner.Tab wide and 28 pixels high.
                    .Size = New Size(Owner.Tab.Width * 2, 28)
                    ' The panel name carries the int_id prefix P_ and the Tag holds the bare
                    ' int_id as a string.
                    .Name = "P_" & r("int_id")
                    .Tag = CStr(r("int_id"))
                End With

                Dim Tbl_L As New MyTableLayoutPanel
                With Tbl_L
                    .Name = "TBL"
                    .Tag = "SHOW"
                    .CellBorderStyle = TableLayoutPanelCellBorderStyle.None
                    .Dock = DockStyle.Fill
                    ' Fixed widths are 210 for the label, 500 for the entry control, 30 for Search
                    ' and 38 for Add, with the last column sized to the read-only name box when
                    ' one is added.
                    .ColumnCount = 5

                    .ColumnStyles.Clear()
                    .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 210))
                    .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 500))
                    .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30))
                    .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 38))
                    .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize, 160))

                    Dim l As New Label
                    With l
                        .Padding = New Padding(0, 0, 0, 0)
                        .Margin = New Padding(0, 3, 0, 0)
                        .Name = "L_" & r("int_id")
                        .Text = r("var_name")
                        ' When IsUnicode accepts the field name, the label gets a 9-point font of
                        ' its own instead of the inherited one.
                        If IsUnicode(r("var_name")) Then
                            .Font = New Font("Khmer OS System", 9)
                        End If
                        .Dock = DockStyle.Fill
                    End With
                    Tbl_L.Controls.Add(l, 0, 0)

                    ' Only these three types get a picker; every other var_type falls through to a
                    ' TextBox.
                    If r("var_type") = "DATE TIME" Or r("var_type") = "DATE" Or r("var_type") = "TIME" Then
                        Dim d As New DateTimePicker
                        With d
                            ' CustomFormat only takes effect while Format is Custom, so this line
                            ' must stay before the format choice.
                            .Format = DateTimePickerFormat.Custom
                            If r("var_type") = "DATE" Then
                                .CustomFormat = "dd-MMM-yyyy"
                            ElseIf r("var_type") = "TIME" Then
                                .CustomFormat = "hh:mm tt"
                            ElseIf r("var_type") = "DATE TIME" Then
                                .CustomFormat = "dd-MMM-yyyy hh:mm tt"
                            Else
                                .CustomFormat = "dd-MMM-yyyy"
                            End If
                            .Padding = New Padding(0, 0, 0, 0)
                            .Margin = New Padding(0, 0, 0, 0)
                            ' A date field gets no event handlers; its value is read straight from
                            ' the picker named DAT_ plus int_id.
                            .Name = "DAT_" & r("int_id")
                            .Dock = DockStyle.Fill
                        End With
                        Tbl_L.Controls.Add(d, 1, 0)
                    Else
                        Dim t As New TextBox
                        With t
                            .Padding = New Padding(0, 0, 0, 0)
                            .Margin = New Padding(0, 0, 0, 0)
                            .Name = "T_" & r("int_id")
                            ' The Tag joins both type columns with a colon, for example "PARENT
                            ' LIST:X" when var_par_type is X, so handlers can recover the field's
                            ' types from the control alone.
                            .Tag = r("var_type") & ":" & r("var_par_type")
                            .Dock = DockStyle.Fill
                        End With
                        Tbl_L.Controls.Add(t, 1, 0)
                        If r("var_type") = "LIST" Or r("var_type") = "PARENT LIST" _
                                Then
                            ' Removing before adding leaves exactly one subscription, because
                            ' RemoveHandler on a handler that is not attached does nothing.
                            RemoveHandler t.KeyPress, AddressOf FIELD_KEYPRESS_SEARCH
                            AddHandler t.KeyPress, AddressOf FIELD_KEYPRESS_SEARCH
                            Dim bSearch = New MyCustomButton("Search")
                            With bSearch
                                RemoveHandler .Click, AddressOf FIELD_B_SEARCH_CLICK
                                AddHandler .Click, AddressOf FIELD_B_SEARCH_CLICK
                                .Padding = New Padding(0, 0, 0, 0)
                                .Margin = New Padding(3, 0, 0, 0)
                                .Name = "B_" & r("int_id")
                                .Tag = r("var_type") & ":" & r("var_par_type")
                            End With
                            Tbl_L.Controls.Add(bSearch, 2, 0)
                            Dim bAdd = New MyCustomButton("Add")
                            With bAdd
                                RemoveHandler .Click, AddressOf FIELD_B_ADD_CLICK
                                AddHandler .Click, AddressOf FIELD_B_ADD_CLICK
                                .Padding = New Padding(0, 0, 0, 0)
                                .Margin = New Padding(3, 0, 0, 0)
                                .Name = "B_A_" & r("int_id")
                                .Tag = r("var_type") & ":" & r("var_par_type")
                            End With
                            Tbl_L.Controls.Add(bAdd, 3, 0)
                            ' Only PARENT LIST fills column 4 with a read-only name box; a plain
                            ' LIST row leaves that column empty.
                            If r("var_type") = "PARENT LIST" Then
                                Dim TxtName = New TextBox
                                With TxtName
                                    .Padding = New Padding(0, 0, 0, 0)
                                    .Margin = New Padding(0, 0, 0, 0)
                                    .Name = "T_N_" & r("int_id")
                                    .Tag = r("var_type") & ":" & r("var_par_type")
                                    .Dock = DockStyle.Fill
                                    .ReadOnly = True
                                End With
                                Tbl_L.Controls.Add(TxtName, 4, 0)
                            End If
                        ElseIf r("var_type") = "NUMBER" Then
                            RemoveHandler t.KeyPress, AddressOf FIELD_KEYPRESS
                            AddHandler t.KeyPress, AddressOf FIELD_KEYPRESS
                            RemoveHandler t.MouseDown, AddressOf FIELD_MOUSEDOWN
                            AddHandler t.MouseDown, AddressOf FIELD_MOUSEDOWN
                            RemoveHandler t.Leave, AddressOf FIELD_LEAVE
                            AddHandler t.Leave, AddressOf FIELD_LEAVE
                        End If
                    End If
                End With
                ' The table goes into the row panel and the panel into FP, so the row shows only
                ' after this final add.
                p.Controls.Add(Tbl_L)
                FP.Controls.Add(p)
            End Sub
        End Class
    End Class
End Module

#End Region


#Region "Socket"

''' <summary>
''' Runs the client side of a TCP connection and carries UTF-16 JSON text in both directions.
''' </summary>
Public Class ClientSocket
    ''' <summary>
    ''' clientSocket is created once in the constructor and nothing reassigns it, so an instance
    ''' cannot reconnect once StopSocket has closed it.
    ''' </summary>
    Private serverSocket, clientSocket As Socket
    ''' <summary>
    ''' OnConnect sets Connected; Wait tells the constructor whether OnConnect has already signalled
    ''' before the constructor could block.
    ''' </summary>
    Public Connected As Boolean = False, Wait As Boolean = True
    Private IP As String
    Private Port As Integer
    Public Event RecieveData As EventHandler
    Public Event ConnectionFail As EventHandler
    ''' <summary>
    ''' Guards the connect handshake between the constructor and OnConnect.
    ''' </summary>
    Private syncObj As New Object
    ' Keeps a byte of a character split between two reads for the next one.
    Private decoder As Decoder = Encoding.Unicode.GetDecoder()
    ''' <summary>
    ''' Does not return until the connect attempt has succeeded or failed; check Connected
    ''' afterwards.
    ''' </summary>
    Public Sub New(IP As String, port As Integer)
        Me.IP = IP
        Me.Port = port
        clientSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Try
            Dim ip2 As IPAddress = Nothing
            ' A literal address is used as is; anything else is resolved through DNS.
            Dim result As Boolean = IPAddress.TryParse(IP, ip2)
            If Not result Then
                Dim hosts As IPHostEntry = Dns.GetHostEntry(IP)
                ' Takes the first resolved IPv4 address, which the socket can reach.
                Dim hostAddress As IPAddress = (From ip1 As System.Net.IPAddress In hosts.AddressList Where ip1.IsIPv6LinkLocal = False AndAlso ip1.IsIPv6Multicast = False AndAlso ip1.IsIPv6SiteLocal = False AndAlso ip1.AddressFamily = AddressFamily.InterNetwork).FirstOrDefault()
                IP = hostAddress.ToString().Trim()
            End If
        Catch ex As Exception

        End Try
        ' Parse throws here when IP is still not a literal address, so the constructor fails with
        ' that exception.
        Dim end_point As IPAddress = IPAddress.Parse(IP)
        Dim ip_end_point As New IPEndPoint(end_point, port)
        ' The lock stops OnConnect from pulsing before the constructor waits, since Monitor.Wait
        ' releases the lock while blocked. If the callback ran on this thread inside BeginConnect,
        ' the lock is reentrant, so its pulse finds no waiter and it sets Wait to False, and the
        ' constructor skips waiting instead of blocking for ever.
        SyncLock syncObj
            clientSocket.BeginConnect(ip_end_point, New AsyncCallback(AddressOf OnConnect), Nothing)
            If Wait Then
                Monitor.Wait(syncObj)
            End If
            ' Restores the flag so the next handshake starts from the same state.
            Wait = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' A socket that never connected, or one already stopped, is only closed.
    ''' </summary>
    Public Sub StopSocket()
        ' Shutdown and Disconnect run only on a live connection, because they throw on a socket
        ' that is not connected.
        If clientSocket.Connected Then
            clientSocket.Shutdown(SocketShutdown.Both)
            clientSocket.Disconnect(False)
        End If
        clientSocket.Close()
        clientSocket.Dispose()
    End Sub

    ''' <summary>
    ''' Finishes the connect, starts the first receive and records the outcome in Connected. It
    ''' signals the constructor whether or not the connect succeeded.
    ''' </summary>
    Private Sub OnConnect(ByVal ar As IAsyncResult)
        Try
            clientSocket.EndConnect(ar)
            Dim so As New StateObject
            so.workSocket = clientSocket
            ' The StateObject carries the buffer and the text builder from one receive to the
            ' next.
            clientSocket.BeginReceive(so.buffer, 0, StateObject.BufferSize, SocketFlags.None, New AsyncCallback(AddressOf OnRecieve), so)
            Connected = True
        Catch ex As Exception
            Connected = False
        End Try
        ' Pulse wakes the waiting constructor, and Wait = False covers the case where no one is
        ' waiting yet.
        SyncLock syncObj
            Monitor.Pulse(syncObj)
            Wait = False
        End SyncLock
    End Sub

    ''' <summary>
    ''' Any exception ends the receive loop silently, because no further BeginReceive is issued.
    ''' </summary>
    Private Sub OnRecieve(ByVal ar As IAsyncResult)
        Try
            Dim so As StateObject = CType(ar.AsyncState, StateObject)
            Dim bytesRead As Integer
            Dim errorCode As SocketError
            bytesRead = so.workSocket.EndReceive(ar, errorCode)
            ' A socket error, a zero-byte read or a peer that looks closed stops the loop here,
            ' since the next receive is only started inside this branch.
            If errorCode = SocketError.Success And SocketConnected(so.workSocket) And bytesRead > 0 Then
                ' The array is sized by GetCharCount, and only the count GetChars reports is
                ' appended to the builder.
                Dim chars(decoder.GetCharCount(so.buffer, 0, bytesRead) - 1) As Char
                so.sb.Append(chars, 0, decoder.GetChars(so.buffer, 0, bytesRead, chars, 0))
                Array.Clear(so.buffer, 0, 6143)
                ' Each whole top-level object in the text is one message, raised in turn. A
                ' partial one stays in the builder and the next read appends to it.
                Dim text As String = so.sb.ToString, depth As Integer = 0, quoted As Boolean = False, start As Integer = 0
                ' Braces count only outside quoted strings, so a brace inside a JSON string value
                ' does not split a message. Example: for the text {"a":"}"}{"b": the first object
                ' closes at index 9, characters 0 to 9 are raised, start becomes 10, and {"b":
                ' stays buffered.
                For i As Integer = 0 To text.Length - 1
                    If quoted Then
                        ' Inside a string, a backslash skips the next character, so an escaped
                        ' quote does not end the string.
                        If text(i) = "\"c Then i += 1 Else quoted = (text(i) <> """"c)
                    ElseIf text(i) = """"c Then
                        quoted = True
                    ElseIf text(i) = "{"c Then
                        depth += 1
                    ElseIf text(i) = "}"c AndAlso depth > 0 Then
                        depth -= 1
                        If depth > 0 Then Continue For
                        Try
                            ' A malformed message is dropped.
                            Dim returnSocket As SocketResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of SocketResult)(text.Substring(start, i + 1 - start))
                            ' The decoded SocketResult is passed as the sender with no event args,
                            ' and handlers run on the thread that runs this receive callback.
                            RaiseEvent RecieveData(returnSocket, Nothing)
                        Catch ex As Exception

                        End Try
                        ' Text before a message's opening brace, such as whitespace, is included
                        ' in the next substring and left to the JSON parser.
                        start = i + 1
                    End If
                Next
                ' Drops every raised message from the builder and keeps the unfinished tail for
                ' the next read.
                so.sb.Remove(0, start)
                ' Re-arms the receive with the same StateObject, so at most one receive is pending
                ' at a time.
                clientSocket.BeginReceive(so.buffer, 0, StateObject.BufferSize, SocketFlags.None, New AsyncCallback(AddressOf OnRecieve), so)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Send(data As SocketData)
        ' Indented output puts its line breaks outside strings, so the receiving side's brace scan
        ' still finds each object's end.
        Dim json As String = Newtonsoft.Json.JsonConvert.SerializeObject(data, Newtonsoft.Json.Formatting.Indented)
        Send(json, clientSocket)
    End Sub

    Private Sub Send(msg As String, client As Socket)
        If SocketConnected(client) And client.Connected Then
            ' Sends UTF-16 bytes, the same encoding the receive side decodes.
            Dim byteMsg() As Byte = Encoding.Unicode.GetBytes(msg)
            client.BeginSend(byteMsg, 0, byteMsg.Length, SocketFlags.None, New AsyncCallback(AddressOf OnSend), client)
        Else
            ' ConnectionFail is raised with no sender and no args, and the data is discarded
            ' rather than queued.
            RaiseEvent ConnectionFail(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Completes the send and swallows any failure, so a failed send raises no event.
    ''' </summary>
    Private Sub OnSend(ByVal ar As IAsyncResult)
        Try
            Dim client As Socket = CType(ar.AsyncState, Socket)
            client.EndSend(ar)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Poll waits up to 1000 microseconds. A socket that polls readable with no bytes available has
    ''' been closed by the peer.
    ''' </summary>
    Private Function SocketConnected(s As Socket) As Boolean
        Dim part1 As Boolean = s.Poll(1000, SelectMode.SelectRead)
        Dim part2 As Boolean = (s.Available = 0)
        ' Readable plus zero bytes means closed, so only that combination returns False. A socket
        ' with unread data counts as connected.
        If part1 And part2 Then
            Return False
        Else
            Return True
        End If
    End Function
End Class

#End Region


#Region "Class ResourceManager"

Namespace My.Resources

    ''' <summary>
    '''   A strongly-typed resource class, for looking up localized strings, etc.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        ''' <summary>
        ''' Created on the first ResourceManager read and then reused for every later lookup.
        ''' </summary>
        Private resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' Stays Nothing until Culture is set.
        ''' </summary>
        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    ' Looks up the CustomClass.Resources resources in the assembly that contains
                    ' this module.
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CustomClass.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
    End Module
End Namespace

#End Region


#Region "Custom MySetting"

Namespace My
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the single shared instance so property access from several threads is
        ''' serialized.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

Namespace My
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Returns the same shared instance as MySettings.Default, so both paths read and write the
        ''' same settings.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.CustomClass.My.MySettings
            Get
                Return Global.CustomClass.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace

#End Region
