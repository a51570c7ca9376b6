Imports System.Drawing.Drawing2D
Imports MySql.Data.MySqlClient

Partial Public Module CustomModule
    ''' <summary>True when a connection opens with the given connection string.</summary>
    Public Function DBConnection(ByVal ConString As String) As Boolean
        Try
            Using c As New MySqlConnection(ConString)
                c.Open()
                Return c.State = ConnectionState.Open
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes a thumbnail of Source, Size pixels wide, to Dest, with the watermark image drawn in
    ''' its lower right corner when that file exists.
    ''' </summary>
    Public Sub ResizeImage(ByVal Source As String, ByVal Dest As String, ByVal Size As Integer, ByVal WaterMark As String)
        Using src As New Bitmap(Source.Replace("\", "/"))
            Dim h As Integer = Math.Max(1, CInt(src.Height * Size / src.Width))
            Using thumb As New Bitmap(Size, h), g = Graphics.FromImage(thumb)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.DrawImage(src, 0, 0, Size, h)
                If FileExists(WaterMark) Then
                    Using w As New Bitmap(WaterMark.Replace("\", "/"))
                        Dim ww As Integer = Math.Min(w.Width, Size \ 3), wh As Integer = Math.Max(1, CInt(w.Height * ww / w.Width))
                        g.DrawImage(w, Size - ww, h - wh, ww, wh)
                    End Using
                End If
                thumb.Save(Dest.Replace("\", "/"), src.RawFormat)
            End Using
        End Using
    End Sub
End Module
