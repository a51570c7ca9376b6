Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Holds one saved database connection. In the file, the six string fields are encoded with
''' AMESecurity.MyEnc and P1 is stored unencoded; Deserialize decodes the strings in memory.
''' </summary>
<Serializable()> Public Class AMEConnection
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Arguments map one to one onto the fields. Serialize passes strings that are already encoded,
    ''' so the constructor does no encoding itself.
    ''' </summary>
    Public Sub New(ByVal P1 As Boolean, ByVal P2 As String, ByVal P3 As String, ByVal P4 As String, ByVal P5 As String, ByVal P6 As String, ByVal P7 As String)
        Me.P1 = P1
        Me.P2 = P2
        Me.P3 = P3
        Me.P4 = P4
        Me.P5 = P5
        Me.P6 = P6
        Me.P7 = P7
    End Sub
    Private P1 As Boolean
    Private P2 As String
    Private P3 As String
    Private P4 As String
    Private P5 As String
    Private P6 As String
    Private P7 As String

    Public Property SET_P1() As Boolean
        Get
            Return P1
        End Get
        Set(ByVal value As Boolean)
            P1 = value
        End Set
    End Property
    Public Property SET_P2() As String
        Get
            Return P2
        End Get
        Set(ByVal value As String)
            P2 = value
        End Set
    End Property
    Public Property SET_P3() As String
        Get
            Return P3
        End Get
        Set(ByVal value As String)
            P3 = value
        End Set
    End Property
    Public Property SET_P4() As String
        Get
            Return P4
        End Get
        Set(ByVal value As String)
            P4 = value
        End Set
    End Property
    Public Property SET_P5() As String
        Get
            Return P5
        End Get
        Set(ByVal value As String)
            P5 = value
        End Set
    End Property
    Public Property SET_P6() As String
        Get
            Return P6
        End Get
        Set(ByVal value As String)
            P6 = value
        End Set
    End Property
    Public Property SET_P7() As String
        Get
            Return P7
        End Get
        Set(ByVal value As String)
            P7 = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the string from P3 through P7 only; P1 and P2 play no part. With P3 "host1", P4
    ''' "3306", P5 "u", P6 "p" and P7 "d", it starts
    ''' "server=host1;port=3306;uid=u;pwd='p';database=d;" and then adds the fixed options. The
    ''' password is wrapped in single quotes.
    ''' </summary>
    Public Function MyConnection() As String
        Return "server=" & P3 & ";port=" & P4 & ";uid=" & P5 & ";pwd='" & P6 & "';database=" & P7 & ";CharacterSet=utf8;CheckParameters=False;convertzerodatetime=True"
    End Function


    Public Function Deserialize() As List(Of AMEConnection)
        ' Reads the same file Serialize writes, in the startup folder. FileMode.Open fails if the
        ' file does not exist yet.
        Dim ReadFromBinary As New FileStream(Application.StartupPath & "\AMEConnection.bin", FileMode.Open)
        Dim Formatter As New BinaryFormatter()
        ' The binder rejects any type name other than the connection class and its list before the
        ' formatter builds any object.
        Formatter.Binder = New AMEConnectionBinder()
        Dim obj As Object
        Try
            obj = Formatter.Deserialize(ReadFromBinary)
        Finally
            ReadFromBinary.Close()
        End Try
        Dim Connections As List(Of AMEConnection) = TryCast(obj, List(Of AMEConnection))

        ' Serialize encoded each string field with MyEnc, so each is decoded in place here. P1 was
        ' never encoded and keeps its value.
        Dim AMEsec As New AMESecurity
        Connections.ForEach(Sub(C As AMEConnection)
                         C.SET_P1 = C.SET_P1
                         C.SET_P2 = AMEsec.MyDec(C.SET_P2)
                         C.SET_P3 = AMEsec.MyDec(C.SET_P3)
                         C.SET_P4 = AMEsec.MyDec(C.SET_P4)
                         C.SET_P5 = AMEsec.MyDec(C.SET_P5)
                         C.SET_P6 = AMEsec.MyDec(C.SET_P6)
                         C.SET_P7 = AMEsec.MyDec(C.SET_P7)
                     End Sub)

        Return Connections

    End Function

    ''' <summary>
    ''' Expects DataTable columns 0 to 6 in the order P1 to P7. Column 0 must convert with CBool and
    ''' the rest with CStr, and each row becomes one encoded AMEConnection in the written list.
    ''' </summary>
    Public Sub Serialize(ByVal DT As DataTable)

        Dim AMEsec As New AMESecurity

        Dim List As New List(Of AMEConnection)

        DT.Rows.Cast(Of DataRow).ToList().ForEach(Sub(r As DataRow)

                                                      Dim Connection As New AMEConnection(CBool(r(0)), AMEsec.MyEnc(CStr(r(1))), AMEsec.MyEnc(CStr(r(2))), AMEsec.MyEnc(CStr(r(3))), AMEsec.MyEnc(CStr(r(4))), AMEsec.MyEnc(CStr(r(5))), AMEsec.MyEnc(CStr(r(6))))

                                                      List.Add(Connection)

                                                  End Sub)
        ' Writes to the path Deserialize reads, so a later Deserialize returns this list.
        Dim WriteToBinary As New FileStream(Application.StartupPath & "\AMEConnection.bin", FileMode.OpenOrCreate)

        Dim Formatter As New BinaryFormatter()

        Formatter.Serialize(WriteToBinary, List)
        WriteToBinary.Close()

    End Sub

    Private Class AMEConnectionBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' For the allowed names, returning Nothing leaves type resolution to the formatter.
            ' Any other name throws, and that fails the whole load.
            If typeName.StartsWith("CustomClass.AMEConnection") OrElse typeName.StartsWith("System.Collections.Generic.List`1[[CustomClass.AMEConnection,") Then
                Return Nothing
            End If
            Throw New SerializationException("Unexpected type in connection file: " & typeName)
        End Function
    End Class

End Class
