' Helpers for Windows Forms screens and for MySQL access. The UI helpers fill date pickers from a
' period choice, list report files from the application's File\RPT folder and attach tooltips. The
' data helpers each open their own connection from the shared ConString and run one command with
' no timeout. They close that connection in Finally, so no connection outlives a call. GetTable
' builds a parameterized SELECT from field/operator/value arrays, and Loading_Message uses it to
' read message text from ame_sys_msg. The existence and connection checks run on a task but block
' on its Result.
Imports System.IO
Imports System.Data.Common
Imports System.Management
Imports Newtonsoft.Json

Partial Public Module CustomModule

    ''' <summary>
    ''' Both pickers are disabled first, and only "Range" enables them again, so every other choice
    ''' fixes the dates. With no selection, or an item that is none of these five, the pickers stay
    ''' disabled and keep their old values. SelectedItem is compared as an object against each
    ''' string.
    ''' </summary>
    Sub LoadSysDateRange(ByVal Cmb As ComboBox, ByVal DF As DateTimePicker, ByVal DT As DateTimePicker)
        EnableCtrl(False, DF, DT)
        If Cmb.SelectedIndex >= 0 Then
            Select Case Cmb.SelectedItem
                Case "All"
                    ' "All" gets the same one-day range as "Today". The values are set, but the
                    ' pickers stay disabled.
                    DF.Value = Now.Date
                    DT.Value = Now.Date
                Case "Range"
                    EnableCtrl(True, DF, DT)
                    DF.Value = New DateTime(Today.Year, Today.Month, 1)
                    DT.Value = Today.Date
                Case "Today"
                    DF.Value = Now.Date
                    DT.Value = Now.Date
                Case "This Period"
                    DF.Value = New DateTime(Now.Year, Now.Month, 1)
                    ' Month end is the first of next month minus one day. A 30-day month gives the
                    ' 1st to the 30th, and a leap February ends on the 29th.
                    DT.Value = DF.Value.Date.AddMonths(1).AddDays(-1)
                Case "This Year"
                    DF.Value = New DateTime(Now.Year, 1, 1)
                    DT.Value = DF.Value.Date.AddYears(1).AddDays(-1)
            End Select
        End If
    End Sub

    Sub LoadSysRepPath(ByVal Cmb As ComboBox, ByVal Path As String)
        Cmb.Text = ""
        Cmb.Items.Clear()
        ' GetFiles returns full paths, so the combo holds full paths rather than bare names. Only
        ' the top level of StartupPath\File\RPT is searched.
        For Each FileName As String In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\File\RPT", FileIO.SearchOption.SearchTopLevelOnly, "*.RPT")
            ' The prefix is the file name up to the first underscore. With Path "SALES",
            ' "SALES_Monthly.RPT" is added. A name with no underscore keeps its extension in the
            ' prefix, so it matches only a Path that includes the extension.
            If IO.Path.GetFileName(FileName).Split("_"c)(0) = Path Then Cmb.Items.Add(FileName)
        Next
    End Sub

    ''' <summary>
    ''' Ctrl, Title and Icon are parallel arrays, and Title and Icon must be at least as long as
    ''' Ctrl or the loop fails. Each control gets its own ToolTip with the shared AppMsg title, and
    ''' Title(i) is the text shown.
    ''' </summary>
    Sub LoadToolTip(ByVal Ctrl As Control(), ByVal Title As String(), ByVal Icon As ToolTipIcon())
        For i As Integer = 0 To Ctrl.Length - 1
            Dim tp As New ToolTip()
            tp.ToolTipTitle = AppMsg
            tp.SetToolTip(Ctrl(i), Title(i))
            tp.ToolTipIcon = Icon(i)
        Next
    End Sub

    Function DirectoryExists(ByVal FolderName As String) As Boolean
        ' In VB a Nothing string compares equal to "", so Nothing also returns False without
        ' touching the disk.
        If FolderName = "" Then Return False
        Dim t As New Task(Of Boolean)(Function() IO.Directory.Exists(FolderName))
        t.Start()
        ' Result blocks until the check ends, so the caller still waits. A fault inside the task
        ' would surface as an AggregateException.
        Return t.Result
    End Function

    Function FileExists(ByVal FileName As String) As Boolean
        If FileName = "" Then Return False
        Dim t As New Task(Of Boolean)(Function() IO.File.Exists(FileName))
        t.Start()
        Return t.Result
    End Function

    Function CheckConnection(ByVal ConString As String) As Boolean
        Dim t As New Task(Of Boolean)(Function() DBConnection(ConString))
        t.Start()
        ' DBConnection runs on a task, but Result blocks, so this call is synchronous. An
        ' exception thrown there arrives wrapped in an AggregateException.
        Return t.Result
    End Function

    Function Loading_Message(ByVal MT As MSG_TYPE, ByVal MS As MSG_KEY, ByVal ParamArray Params() As String) As Boolean
        ' The message text is looked up by the enum member's name in var_keyword, through
        ' GetTable's parameterized WHERE.
        Dim dt As DataTable = GetTable("ame_sys_msg", "var_msg", Nothing, {"var_keyword", "=", MS.ToString})
        If dt.Rows.Count > 0 Then
            Dim Msg As String = dt(0)(0).ToString()
            For i As Integer = 1 To Params.Length
                ' Placeholders are numbered from 1. With Params ("A1"), every "param1" in the text
                ' becomes "A1".
                Msg = Msg.Replace("param" & i, Params(i - 1))
            Next
            Select Case MT
                Case MSG_TYPE.ERR
                    Return MsgBox(Msg, MsgBoxStyle.Critical, AppMsg)
                Case MSG_TYPE.INF
                    Return MsgBox(Msg, MsgBoxStyle.Information, AppMsg)
                Case MSG_TYPE.QUE
                    ' Only the question type asks Yes/No, and it returns True only for Yes. The
                    ' other types convert the non-zero MsgBox result to True.
                    Return MsgBox(Msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, AppMsg) = MsgBoxResult.Yes
                Case MSG_TYPE.WAR
                    Return MsgBox(Msg, MsgBoxStyle.Exclamation, AppMsg)
            End Select
        End If
        ' When no message is stored for the key, nothing is shown and False is returned. The same
        ' happens for a type not handled above.
        Return False
    End Function

    Function GetFunction(ByVal StrProName As String, ByVal ParamArray Params() As Object) As Object
        Dim MyCon As New MySql.Data.MySqlClient.MySqlConnection(ConString)
        Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(StrProName, MyCon)
        Dim RetData As MySql.Data.MySqlClient.MySqlParameter
        Try
            If MyCon.State = System.Data.ConnectionState.Closed Then MyCon.Open()
            ' A timeout of 0 lets the command wait without limit.
            cmd.CommandTimeout = 0
            cmd.CommandType = System.Data.CommandType.StoredProcedure
            For i As Integer = 0 To Params.Length - 1 Step 2
                cmd.Parameters.AddWithValue("@" & Params(i), Params(i + 1))
            Next
            ' The return parameter is added after the inputs and read once ExecuteNonQuery has
            ' run. Its value is the function's result.
            RetData = cmd.Parameters.Add("@RETURN_VALUE", MySql.Data.MySqlClient.MySqlDbType.VarChar)
            RetData.Direction = ParameterDirection.ReturnValue
            cmd.ExecuteNonQuery()

            Return RetData.Value
        Catch ex As MySql.Data.MySqlClient.MySqlException
            Throw ex
        Finally
            ' Finally runs after the Return value is computed, so the connection is closed on both
            ' success and error.
            If MyCon.State = ConnectionState.Open Then
                MyCon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uses the same name/value pair layout as GetFunction. Fill adds one table for each result set
    ''' the procedure returns. The copy is returned while the connection is closed in Finally.
    ''' </summary>
    Function GetProcedure(ByVal StrProName As String, ByVal ParamArray Params() As Object) As DataSet
        Dim MyCon As New MySql.Data.MySqlClient.MySqlConnection(ConString)
        Try
            If MyCon.State = System.Data.ConnectionState.Closed Then MyCon.Open()
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(StrProName, MyCon)
            cmd.CommandTimeout = 0
            cmd.CommandType = System.Data.CommandType.StoredProcedure
            If Params.Length > 0 Then
                For i As Integer = 0 To Params.Length - 1 Step 2
                    cmd.Parameters.AddWithValue("@" & Params(i), Params(i + 1))
                Next
            End If
            Using MyAdpter As New MySql.Data.MySqlClient.MySqlDataAdapter(cmd)
                Dim MyDS As New DataSet
                MyAdpter.Fill(MyDS)
                Return MyDS.Copy
            End Using
        Catch ex As MySql.Data.MySqlClient.MySqlException
            Throw ex
        Finally
            If MyCon.State = ConnectionState.Open Then
                MyCon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds SELECT Field FROM TableName, then WHERE, GROUP BY, HAVING and ORDER BY in SQL's
    ''' order. Field, TableName, GroupBy, OrderBy, column names and operators go straight into the
    ''' text, and only values become parameters. In Cond and Having, the first condition is field,
    ''' operator, value, and each later one is connector, field, operator, value, e.g. {"a", "=", 1,
    ''' "AND", "b", "&gt;", 2}.
    ''' </summary>
    Function GetTable(ByVal TableName As String, ByVal Field As String, Optional ByVal OrderBy As String = Nothing, Optional ByVal Cond As Object() = Nothing, Optional ByVal Having As Object() = Nothing, Optional ByVal GroupBy As String = Nothing) As DataTable
        Dim StrSQL As String = "SELECT " & Field & " FROM " & TableName & " "
        Dim WStr As String = ""
        Dim ListCmd As New List(Of Object)
        Dim ListParam As New List(Of String)
        If Not IsNothing(Cond) Then
            WStr += " WHERE "
            Dim count As Integer = 0
            Dim j As Integer = 0
            ' Each pass handles one condition. For two conditions the array has 7 items and the
            ' bound is 7 - 6/3 = 5, so i takes 0 and 3.
            For i As Integer = 0 To Cond.Length - (Cond.Length - 1) / 3 Step 3
                ' count is the pass number. Later conditions start at i + count - 2 (index 3, 7,
                ' 11...) because each takes four slots rather than three.
                count += 1
                j += 1
                If i = 0 Then
                    ' IN and NOT IN are matched case-insensitively. Their value slot must hold an
                    ' Object array, with one parameter per element.
                    If UCase(Cond(i + 1)) = "IN" OrElse UCase(Cond(i + 1)) = "NOT IN" Then
                        Dim arg() As Object = Cond(i + 2)
                        If arg.Length > 0 Then
                            For k As Integer = 0 To arg.Length - 1
                                If k = 0 Then
                                    ' {"id", "IN", {4, 7}} yields " id IN(@Field1,@Field2)" with 4
                                    ' and 7 bound in order. j keeps rising, so names stay unique
                                    ' across conditions.
                                    WStr += " " & Cond(i) & " " & Cond(i + 1) & "(@Field" & j
                                    If k = arg.Length - 1 Then WStr += ")"
                                Else
                                    If k = arg.Length - 1 Then
                                        WStr += ",@Field" & j & ")"
                                    Else
                                        WStr += ",@Field" & j
                                    End If
                                End If
                                ListParam.Add("@Field" & j)
                                ListCmd.Add(arg(k))
                                j += 1
                            Next
                        Else
                            ' An empty list produces IN ('') rather than IN ().
                            WStr += " " & Cond(i) & " " & Cond(i + 1) & " ('')"
                        End If
                    Else
                        WStr += " " & Cond(i) & " " & Cond(i + 1) & " @Field" & j
                        ListParam.Add("@Field" & j)
                        ' For the first condition j is 1 here, so this reads Cond(2).
                        ListCmd.Add(Cond(i + j + 1))
                    End If
                Else
                    If UCase(Cond(i + count)) = "IN" OrElse UCase(Cond(i + count)) = "NOT IN" Then
                        Dim arg() As Object = Cond(i + count + 1)
                        If arg.Length > 0 Then
                            For k As Integer = 0 To arg.Length - 1
                                If k = 0 Then
                                    WStr += " " & Cond(i + count - 2) & " " & Cond(i - 1 + count) & " " & Cond(i + count) & "(@Field" & j
                                    If k = arg.Length - 1 Then WStr += ")"
                                Else
                                    If k = arg.Length - 1 Then
                                        WStr += ",@Field" & j & ")"
                                    Else
                                        WStr += ",@Field" & j
                                    End If
                                End If
                                ListParam.Add("@Field" & j)
                                ListCmd.Add(arg(k))
                                j += 1
                            Next
                        Else
                            ' A later condition with an empty list is written as the first one is,
                            ' with its own operator and ('').
                            WStr += " " & Cond(i + count - 2) & " " & Cond(i - 1 + count) & " " & Cond(i + count) & " ('')"
                        End If
                    Else
                        ' For the second condition (i = 3, count = 2), this writes Cond(3) to
                        ' Cond(5) and binds Cond(6).
                        WStr += " " & Cond(i + count - 2) & " " & Cond(i - 1 + count) & " " & Cond(i + count) & " @Field" & j
                        ListParam.Add("@Field" & j)
                        ListCmd.Add(Cond(i + count + 1))
                    End If
                End If
            Next
            StrSQL += WStr
        End If
        If Not IsNothing(GroupBy) Then
            StrSQL += " GROUP BY " & GroupBy
        End If
        If Not IsNothing(Having) Then
            WStr = " HAVING "
            Dim j As Integer = 0
            ' Uses the same layout and bound as Cond, with j taking the role of count, and IN
            ' lists are not expanded here. The operator is joined straight to the parameter, e.g.
            ' " total >@Have1".
            For i As Integer = 0 To Having.Length - (Having.Length - 1) / 3 Step 3
                j += 1
                If i = 0 Then
                    WStr += " " & Having(i) & " " & Having(i + 1) & "@Have" & j
                Else
                    WStr += " " & Having(i - 2 + j) & " " & Having(i - 1 + j) & " " & Having(i + j) & "@Have" & j
                End If
                ListParam.Add("@Have" & j)
                ListCmd.Add(Having(i + j + 1))
            Next
            StrSQL += WStr
        End If
        If Not IsNothing(OrderBy) Then
            StrSQL += " ORDER BY " & OrderBy
        End If
        Dim MyCon As New MySql.Data.MySqlClient.MySqlConnection(ConString)
        Try
            If MyCon.State = ConnectionState.Closed Then
                MyCon.Open()
            End If
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(StrSQL, MyCon)
            cmd.CommandTimeout = 0
            ' ListParam and ListCmd are filled in step, so index i pairs each name with its value.
            For i As Integer = 0 To ListParam.Count - 1
                cmd.Parameters.AddWithValue(ListParam(i), ListCmd(i))
            Next
            Using MyAdpter As New MySql.Data.MySqlClient.MySqlDataAdapter(cmd)
                Dim DtSet As New DataTable
                MyAdpter.Fill(DtSet)
                Return DtSet.Copy
            End Using
        Catch ex As MySql.Data.MySqlClient.MySqlException
            Throw ex
        Finally
            If MyCon.State = ConnectionState.Open Then
                MyCon.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs a procedure for its side effects, using the same name/value pairs. Any exception is
    ''' rethrown, and the connection is closed in Finally.
    ''' </summary>
    Sub ExecuteProcedue(ByVal ProName As String, ByVal ParamArray Params() As Object)
        Dim MyCon As New MySql.Data.MySqlClient.MySqlConnection(ConString)
        Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(ProName, MyCon)
        Try
            If MyCon.State = System.Data.ConnectionState.Closed Then MyCon.Open()
            cmd.CommandType = System.Data.CommandType.StoredProcedure
            cmd.CommandTimeout = 0
            If Params.Length > 0 Then
                For i As Integer = 0 To Params.Length - 1 Step 2
                    cmd.Parameters.AddWithValue("@" & Params(i), Params(i + 1))
                Next
            End If
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        Finally
            If MyCon.State = ConnectionState.Open Then
                MyCon.Close()
            End If
        End Try
    End Sub

End Module
