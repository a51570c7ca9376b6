Imports System.Text

Public Class AMESecurity

    Private r As Random = New Random()

    ''' <summary>
    ''' Base64-encodes the UTF-8 text, wraps it in eight random characters on each side, then
    ''' Base64-encodes the whole string again. For "ab" the inner part is "YWI=", which makes 20
    ''' characters before the outer pass.
    ''' </summary>
    Public Function MyEnc(ByVal P1 As String) As String
        Dim str As String = MyRnd1() & Convert.ToBase64String(Encoding.UTF8.GetBytes(P1))
        str = str & MyRnd2()
        str = Convert.ToBase64String(Encoding.UTF8.GetBytes(str))
        Return str
    End Function

    Public Function MyDec(ByVal str As String) As String
        Try

            str = Encoding.UTF8.GetString(Convert.FromBase64String(str))
            ' Drops the eight leading characters and the last one, and the next line drops seven
            ' more, which removes the eight characters MyRnd2 appended. In the 20-character
            ' example, Substring(8, 11) followed by trimming 7 leaves "YWI=".
            str = str.Substring(8, str.Length - 9)
            str = str.Substring(0, str.Length - 7)
            str = Encoding.UTF8.GetString(Convert.FromBase64String(str))

            Return str.Replace(Convert.ToChar(0), "")

        Catch ex As Exception
            ' Any decoding failure returns the string "0" instead of throwing.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Always returns exactly eight characters, and MyDec's fixed trimming depends on that length.
    ''' </summary>
    Public Function MyRnd1() As String
        Const chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
        Dim sb As New StringBuilder
        For i As Integer = 1 To 8
            Dim c As String = chars.Substring(r.Next(0, 61), 1)
            sb.Append(c)
        Next
        Return sb.ToString()
    End Function

    Public Function MyRnd2() As String
        Const chars As String = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim sb As New StringBuilder
        For i As Integer = 1 To 8
            Dim c As String = chars.Substring(r.Next(0, 61), 1)
            sb.Append(c)
        Next
        Return sb.ToString()
    End Function

End Class
