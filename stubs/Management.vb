' Stands in for the framework's System.Management (WMI) types that AMEHardware uses. The Win32
' classes it asks for are answered from this machine: /proc/cpuinfo, /sys/class/net, the root file
' system's id (statfs), /sys/class/dmi where readable (else /etc/machine-id).
Namespace Global.System.Management
    Public Class SelectQuery
        Public ClassName As String
        Public Sub New(className As String)
            Me.ClassName = className
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Private Query As SelectQuery
        Public Sub New(query As SelectQuery)
            Me.Query = query
        End Sub
        Public Function [Get]() As ManagementObjectCollection
            Return New ManagementClass(Query.ClassName).GetInstances()
        End Function
    End Class

    Public Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    Public Class ManagementObject
        Implements IDisposable
        Private Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub New()
        End Sub
        ' Only win32_logicaldisk paths are asked for; every drive letter is the root file system.
        Public Sub New(path As String)
        End Sub
        Public Sub [Get]()
            Me("VolumeSerialNumber") = StatFs.FileSystemId("/").ToString("X8")
        End Sub
        Default Public Property Item(name As String) As Object
            Get
                ' A name never set throws KeyNotFoundException here, not WMI's
                ' ManagementException.
                Return Values(name)
            End Get
            Set(value As Object)
                Values(name) = value
            End Set
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementClass
        Private ClassName As String
        Public Sub New(className As String)
            Me.ClassName = className
        End Sub
        Public Function GetInstances() As ManagementObjectCollection
            Dim moc As New ManagementObjectCollection
            ' An unlisted class gives an empty collection here, while WMI fails on an unknown
            ' class.
            Select Case ClassName.ToLower()
                Case "win32_processor"
                    ' ProcessorId's low half is the CPUID signature: stepping, model, family and their extensions.
                    Dim cpu = IO.File.ReadAllText("/proc/cpuinfo").Split({vbLf & vbLf}, StringSplitOptions.None)(0).Split(vbLf).Where(Function(l) l.Contains(":")).ToDictionary(Function(l) l.Split(":"c)(0).Trim(), Function(l) l.Split(":"c)(1).Trim())
                    Dim fam As Integer = cpu("cpu family"), model As Integer = cpu("model")
                    Dim mo As New ManagementObject
                    ' Only eight hex digits result, where WMI's ProcessorId has sixteen with the
                    ' feature flags in the high half.
                    mo("processorId") = (CInt(cpu("stepping")) Or (model And 15) << 4 Or Math.Min(fam, 15) << 8 Or (model >> 4) << 16 Or (fam - Math.Min(fam, 15)) << 20).ToString("X8")
                    moc.Add(mo)
                Case "win32_networkadapterconfiguration"
                    For Each nic In IO.Directory.GetDirectories("/sys/class/net").OrderBy(Function(d) d)
                        Dim mo As New ManagementObject
                        ' IPEnabled here means the link is up, not, as in WMI, that TCP/IP is
                        ' enabled on the adapter.
                        mo("IPEnabled") = IO.File.ReadAllText(nic & "/operstate").Trim() = "up"
                        mo("MacAddress") = IO.File.ReadAllText(nic & "/address").Trim().ToUpper()
                        moc.Add(mo)
                    Next
                Case "win32_baseboard"
                    Dim mo As New ManagementObject
                    Try
                        mo("SerialNumber") = IO.File.ReadAllText("/sys/class/dmi/id/board_serial").Trim()
                    Catch ex As Exception
                        mo("SerialNumber") = IO.File.ReadAllText("/etc/machine-id").Trim()
                    End Try
                    moc.Add(mo)
            End Select
            Return moc
        End Function
    End Class

    Friend Module StatFs
        <Runtime.InteropServices.DllImport("libc")>
        Private Function statfs(path As String, buf As Byte()) As Integer
        End Function
        ' f_fsid follows seven 8-byte fields of the 64-bit Linux struct statfs.
        Friend Function FileSystemId(path As String) As Integer
            Dim buf(119) As Byte
            statfs(path, buf)
            Return BitConverter.ToInt32(buf, 56)
        End Function
    End Module
End Namespace
