Imports System.IO
Imports System.Management

Public Class AMEHardware

    ''' <summary>
    ''' Queries every Win32_Processor instance and keeps the ProcessorId of the last one, so with
    ''' several processors only the final entry is reported. With no instances it returns an empty
    ''' string.
    ''' </summary>
    Public Function GetProcessorId() As String
        Dim processorId As String = String.Empty
        Dim query As New SelectQuery("Win32_processor")
        Dim search = New ManagementObjectSearcher(query)
        Dim info As ManagementObject
        Dim data As ManagementObjectCollection = search.Get()

        For Each info In data
            processorId = info("processorId").ToString()
        Next

        Return processorId
    End Function

    ''' <summary>
    ''' Takes the MacAddress of the first IP-enabled adapter and strips its colons, so six
    ''' colon-separated hex pairs become twelve characters. Once a value is found, later adapters
    ''' are not examined.
    ''' </summary>
    Public Function GetMACAddress() As String
        Dim mc As New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        Dim MacAddress As String = String.Empty

        For Each mo As ManagementObject In moc
            If (MacAddress.Equals(String.Empty)) Then
                If mo("IPEnabled") Then
                    MacAddress = mo("MacAddress").ToString()
                End If
                mo.Dispose()
            End If
            MacAddress = MacAddress.Replace(":", String.Empty)
        Next

        Return MacAddress
    End Function

    Public Function GetVolumeSerial(Optional strDriveLetter As String = "C") As String
        ' With the default letter "C", the WMI path is win32_logicaldisk.deviceid="C:".
        Dim os = New ManagementObject(String.Format("win32_logicaldisk.deviceid=""{0}:""", strDriveLetter))
        os.[Get]()
        Return os("VolumeSerialNumber").ToString()
    End Function

    Public Function GetDriveSerialNumber() As String
        Dim objFSO As Object
        Dim objDrive As Object
        Dim SerialNumber As Integer
        objFSO = CreateObject("Scripting.FileSystemObject")
        ' Uses the root of the drive that holds the system directory, read through late-bound COM.
        objDrive = objFSO.GetDrive(System.IO.Path.GetPathRoot(Environment.SystemDirectory & "/"))
        With objDrive
            If .IsReady Then
                SerialNumber = .SerialNumber
            Else
                SerialNumber = -1
            End If
        End With

        ' "X2" pads to at least two hex digits. The -1 used for a drive that is not ready prints
        ' as FFFFFFFF.
        Return SerialNumber.ToString("X2")
    End Function

    Public Function GetMotherBoardID() As String
        Dim mbInfo As String = String.Empty
        Dim query As New SelectQuery("Win32_BaseBoard")
        Dim search = New ManagementObjectSearcher(query)
        Dim info As ManagementObject

        ' As in GetProcessorId, the SerialNumber of the last board returned is the one kept.
        For Each info In search.Get()
            mbInfo = info("SerialNumber").ToString()
        Next

        Return mbInfo
    End Function

End Class
