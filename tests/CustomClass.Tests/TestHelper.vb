Imports System.Runtime.CompilerServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal windows (MsgBox and ShowDialog) that a test's call opens, in order, from a
''' WinForms timer. An answer is a DialogResult, or an Action(Of Form) that works on the window
''' (and sets its DialogResult). The text of each answered window is kept in Seen.
''' </summary>
Public Module TestHelper
    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly Answers As New Queue(Of Object)
    Private ReadOnly Done As New HashSet(Of Form)
    Private WithEvents Tick As New Timer With {.Interval = 50}

    Public Sub Answer(ParamArray A() As Object)
        Seen.Clear()
        Answers.Clear()
        For Each x In A
            Answers.Enqueue(x)
        Next
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        Dim f As Form = Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.Visible AndAlso Not Done.Contains(x)).LastOrDefault
        If IsNothing(f) OrElse Answers.Count = 0 Then Exit Sub
        Done.Add(f)
        ' A message box draws its text: it is read from the box's own string fields.
        Seen.Add(AllText(f) & String.Join(" ", f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) x.GetValue(f))))
        Dim a = Answers.Dequeue()
        If TypeOf a Is DialogResult Then f.DialogResult = a Else CType(a, Action(Of Form))(f)
    End Sub

    Private Function AllText(c As Control) As String
        Return c.Text & " " & String.Join(" ", c.Controls.Cast(Of Control).Select(Function(x) AllText(x)))
    End Function

    ''' <summary>Runs SQL on the test database.</summary>
    Public Sub Sql(Text As String, ParamArray P() As Object)
        Using c As New MySql.Data.MySqlClient.MySqlConnection(ConString), cmd As New MySql.Data.MySqlClient.MySqlCommand(Text, c)
            For i = 0 To P.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, P(i))
            Next
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Lets the message loop run, so timers and painting happen.</summary>
    Public Sub Pump(Optional ms As Integer = 200)
        Dim t = Now.AddMilliseconds(ms)
        While Now < t
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub
End Module
