' Builds and runs INSERT, UPDATE and DELETE statements against MySQL from flat argument arrays,
' and fills a grid one page at a time from a stored procedure. Each write method opens its own
' connection from ConString, binds values as command parameters, runs with no timeout, closes the
' connection in Finally and passes any MySqlException on to the caller. Table names, column names
' and operators go straight into the SQL text; values do not. Paging reads ProcedureName and
' ColumnName, so those must be set through their properties before Pagination_GridView is called.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports MySql.Data.Types
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Partial Public Module CustomModule

#Region "Pagination"
    Public Sub InsertTable(TableName As String, ParamArray Field As [Object]())
        Dim str As [Object] = Nothing
        Dim fi As New List(Of Object)()
        Dim paramNames As New List(Of Object)()
        Dim FiHead As String = Nothing
        Dim x As Integer = 0
        ' x counts the items consumed so far; once it reaches Field.Count the pair is the last one
        ' and gets no trailing comma. With four items, x is 2 and then 4, so only the second name
        ' ends without a comma.
        For i As Integer = 0 To Field.Length - 1 Step 2
            x += 2
            Dim comma As String = ","
            If x = Field.Count Then
                comma = ""
            End If
            FiHead += Field(i) & comma

            str += "@" & Field(i) & comma
            paramNames.Add(Field(i))
            fi.Add(Field(i + 1))
        Next
        Dim sSQL As String = "INSERT INTO " & TableName & "(" & FiHead & ") VALUES(" & str & ")"
        Dim _sqlConnectionSS As New MySqlConnection(ConString)
        Try
            If _sqlConnectionSS.State = ConnectionState.Closed Then
                _sqlConnectionSS.Open()
            End If
            Dim cmd As New MySqlCommand(sSQL, _sqlConnectionSS)
            ' A CommandTimeout of 0 removes the ADO.NET time limit, so a long insert is never cut
            ' off by the client.
            cmd.CommandTimeout = 0
            ' Each name is bound to the value that followed it in Field, matched by position in
            ' the two lists.
            For i As Integer = 0 To paramNames.Count - 1
                cmd.Parameters.AddWithValue(paramNames(i), fi(i))
            Next
            cmd.ExecuteNonQuery()
        Catch ex As MySqlException

            Throw ex

        Finally
            ' The connection closes in Finally, so it is released on success and on a rethrown
            ' error alike.
            If _sqlConnectionSS.State = ConnectionState.Open Then
                _sqlConnectionSS.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Field uses the same name/value pairs as InsertTable. Condition is a flat array: the first
    ''' condition is column, operator, value, and each later one is connector, column, operator,
    ''' value.
    ''' </summary>
    Public Sub UpdateTable(TableName As String, Condition As [Object](), ParamArray Field As [Object]())
        Dim str As [Object] = Nothing
        Dim fi As New List(Of [Object])()
        Dim paramNames As New List(Of String)()
        Dim FiHead As String = Nothing
        Dim x As Integer = 0
        For i As Integer = 0 To Field.Length - 1 Step 2
            x += 2
            Dim comma As String = ","
            If x = Field.Count Then
                comma = ""
            End If
            ' A name containing "*" or "-" loses its first character and becomes an increment or
            ' decrement that treats NULL as 0. "*qty" gives "qty = COALESCE(qty,0) + @qty" and
            ' "-qty" gives "qty = COALESCE(qty,0) - @qty". Any other name becomes a plain "name =
            ' @name".
            FiHead += If(CStr(Field(i)).Contains("*"), (CStr(Field(i)).Substring(1, CStr(Field(i)).Length - 1) & " = COALESCE(" & CStr(Field(i)).Substring(1, CStr(Field(i)).Length - 1) & ",0) + @" & CStr(Field(i)).Substring(1, CStr(Field(i)).Length - 1) & comma), (If(CStr(Field(i)).Contains("-"), (CStr(Field(i)).Substring(1, CStr(Field(i)).Length - 1) & " = COALESCE(" & CStr(Field(i)).Substring(1, CStr(Field(i)).Length - 1) & ",0) - @" & CStr(Field(i)).Substring(1, CStr(Field(i)).Length - 1) & comma), (Field(i) & " = @" & Field(i) & comma))))
            ' The parameter name is stripped the same way as in the SET text, so "*qty" binds as
            ' qty.
            paramNames.Add(If(CStr(Field(i)).Contains("*"), CStr(Field(i)).Substring(1, CStr(Field(i)).Length - 1), (If(CStr(Field(i)).Contains("-"), CStr(Field(i)).Substring(1, CStr(Field(i)).Length - 1), Field(i)))))
            fi.Add(Field(i + 1))
        Next
        Dim sSQL As String = Nothing
        Dim parma As New List(Of [Object])()
        Dim sf As New List(Of String)()
        ' If Condition is Nothing or empty, no WHERE is added and every row of the table is updated.
        If Not IsNothing(Condition) AndAlso Condition.Length > 0 Then
            If Condition.Count > 0 Then sSQL += " WHERE "
            Dim Q As Integer = 0
            ' The bound is a floating-point value because / is used. For 7 items it is 7 - 6/3 =
            ' 5, so n takes the values 0 and 3. For 11 items it is 7.67, so n takes 0, 3 and 6.
            ' Each pass handles exactly one condition.
            For n As Integer = 0 To Condition.Length - (Condition.Length - 1) / 3 Step 3
                Q += 1
                If n = 0 Then
                    sSQL += " " & Condition(n) & " " & Condition(n + 1) & " @Field" & Q
                Else
                    ' For n = 3 and Q = 2 this reads items 3, 4 and 5 (connector, column,
                    ' operator). For n = 6 and Q = 3 it reads items 7, 8 and 9.
                    sSQL += " " & Condition(n + Q - 2) & " " & Condition(n - 1 + Q) & " " & Condition(n + Q) & " @Field" & Q
                End If
                sf.Add("@Field" & Q)
                ' The value sits just after the operator: item 2 for the first condition, then
                ' items 6 and 10. Each value is bound to @Field1, @Field2 and so on, in the same
                ' order.
                parma.Add(Condition(n + Q + 1))
            Next
        End If
        ' With no condition, sSQL is still Nothing, and the statement ends right after the SET
        ' list.
        Dim sSQL1 As String = "UPDATE " & TableName & " SET " & FiHead & sSQL
        Dim _sqlConnectionSS As New MySqlConnection(ConString)
        Try
            If _sqlConnectionSS.State = ConnectionState.Closed Then
                _sqlConnectionSS.Open()
            End If
            Dim cmd As New MySqlCommand(sSQL1, _sqlConnectionSS)
            cmd.CommandTimeout = 0
            For i As Integer = 0 To paramNames.Count - 1
                cmd.Parameters.AddWithValue(paramNames(i), fi(i))
            Next
            If Not IsNothing(Condition) Then
                For j As Integer = 0 To sf.Count - 1
                    cmd.Parameters.AddWithValue(sf(j), parma(j))
                Next
            End If
            cmd.ExecuteNonQuery()
        Catch ex As MySqlException

            Throw ex


        Finally
            If _sqlConnectionSS.State = ConnectionState.Open Then
                _sqlConnectionSS.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Cond has the same layout as UpdateTable's Condition, except that an IN or NOT IN operator
    ''' takes an Object() array as its value. That array is expanded into one placeholder per
    ''' element.
    ''' </summary>
    Public Sub DeleteTable(TableName As String, ParamArray Cond As [Object]())
        Dim field As String = ""
        Dim parma As New List(Of [Object])()
        Dim sf As New List(Of String)()

        If Not IsNothing(Cond) AndAlso Cond.Length > 0 Then
            field += " WHERE "
            Dim Q As Integer = 0
            Dim Q1 As Integer = 0
            ' Q counts conditions and is used for indexing. Q1 numbers the placeholders and also
            ' advances once per element of an IN list, which keeps every @FieldN name unique.
            For n As Integer = 0 To Cond.Length - (Cond.Length - 1) / 3 Step 3
                Q += 1
                Q1 += 1
                If n = 0 Then
                    ' UCase makes the operator check case-insensitive. For {"id","IN",{1,2}}, the
                    ' first element writes "id IN(@Field1" and the last closes it with
                    ' ",@Field2)". A one-element list becomes "IN(@Field1)".
                    If UCase(Cond(n + 1)) = "IN" OrElse UCase(Cond(n + 1)) = "NOT IN" Then
                        Dim CondVal = CType(Cond(n + 2), [Object]())
                        If CondVal.Length > 0 Then
                            For Q2 As Integer = 0 To CondVal.Length - 1
                                If Q2 = 0 Then
                                    field += " " & Cond(n) & " " & Cond(n + 1) & "(@Field" & Q1
                                    If Q2 = CondVal.Length - 1 Then
                                        field += ")"
                                    End If
                                Else
                                    If Q2 = CondVal.Length - 1 Then
                                        field += ",@Field" & Q1 & ")"
                                    Else
                                        field += ",@Field" & Q1
                                    End If
                                End If
                                sf.Add("@Field" & Q1)
                                parma.Add(CondVal(Q2))
                                Q1 += 1
                            Next
                        Else
                            ' An empty list in the first condition is written as IN ('') or
                            ' NOT IN (''), as given.
                            field += " " & Cond(n) & " " & Cond(n + 1) & " ('')"
                        End If
                    Else
                        field += " " & Cond(n) & " " & Cond(n + 1) & " @Field" & Q1
                        sf.Add("@Field" & Q1)
                        ' At n = 0, Q1 is 1, so Cond(2) is the value.
                        parma.Add(Cond(n + Q1 + 1))
                    End If
                Else
                    ' In later conditions the operator is at n + Q, for example item 5 when n = 3
                    ' and Q = 2. The connector and column come just before it.
                    If UCase(Cond(n + Q)) = "IN" OrElse UCase(Cond(n + Q)) = "NOT IN" Then
                        Dim CondVal = CType(Cond(n + Q + 1), [Object]())
                        If CondVal.Length > 0 Then
                            For Q2 As Integer = 0 To CondVal.Length - 1
                                If Q2 = 0 Then
                                    field += " " & Cond(n + Q - 2) & " " & Cond(n - 1 + Q) & " " & Cond(n + Q) & "(@Field" & Q1
                                    If Q2 = CondVal.Length - 1 Then
                                        field += ")"
                                    End If
                                Else
                                    If Q2 = CondVal.Length - 1 Then
                                        field += ",@Field" & Q1 & ")"
                                    Else
                                        field += ",@Field" & Q1
                                    End If

                                End If
                                sf.Add("@Field" & Q1)
                                parma.Add(CondVal(Q2))
                                Q1 += 1
                            Next
                        Else
                            ' An empty list in a later condition is written as in the first one.
                            field += " " & Cond(n + Q - 2) & " " & Cond(n - 1 + Q) & " " & Cond(n + Q) & " ('')"
                        End If
                    Else
                        ' This writes connector, column and operator from items n+Q-2 to n+Q. The
                        ' value is the next item, as in UpdateTable.
                        field += " " & Cond(n + Q - 2) & " " & Cond(n - 1 + Q) & " " & Cond(n + Q) & " @Field" & Q1
                        sf.Add("@Field" & Q1)
                        parma.Add(Cond(n + Q + 1))
                    End If
                End If
            Next
        End If
        ' Each JOIN in TableName adds one alias. A name with one JOIN produces "DELETE T1, T2 FROM
        ' ...", so multi-table names must alias their tables T1, T2 and so on in order.
        Dim tbl = UCase(TableName).Split({" JOIN "}, StringSplitOptions.None).Length
        Dim mytbl As String = ""
        If tbl > 1 Then
            ' With three parts this builds "T1, T2, T3", with a comma after every alias except the
            ' last.
            For q3 As Integer = 1 To tbl
                mytbl &= "T" & q3 & (If(tbl > q3, ", ", ""))
            Next
        End If

        ' For a single table mytbl is empty, so the statement starts "DELETE  FROM".
        Dim sSQL As String = "DELETE " & mytbl & " FROM " & TableName & field

        Dim _sqlConnectionSS As New MySqlConnection(ConString)

        Try

            If _sqlConnectionSS.State = ConnectionState.Closed Then
                _sqlConnectionSS.Open()
            End If
            Dim cmd As New MySqlCommand(sSQL, _sqlConnectionSS)
            cmd.CommandTimeout = 0
            If Not IsNothing(Cond) Then
                For n As Integer = 0 To sf.Count - 1
                    cmd.Parameters.AddWithValue(sf(n), parma(n))
                Next
            End If
            cmd.ExecuteNonQuery()
        Catch myerror As MySqlException

            Throw myerror

        Finally
            If _sqlConnectionSS.State = ConnectionState.Open Then
                _sqlConnectionSS.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Exposes the module-level Param list.
    ''' </summary>
    Public Property Pro_Param() As List(Of [Object])
        Get
            Return Param
        End Get
        Set(value As List(Of [Object]))
            Param = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the stored procedure that Pagination_GridView calls.
    ''' </summary>
    Public Property Pro_ProcedureName() As String
        Get
            Return ProcedureName
        End Get
        Set(value As String)
            ProcedureName = value
        End Set
    End Property

    ''' <summary>
    ''' Its value is sent to the paging procedure as var_column.
    ''' </summary>
    Public Property Pro_ColumnName() As String
        Get
            Return ColumnName
        End Get
        Set(value As String)
            ColumnName = value
        End Set
    End Property

#Region "GridView"
    ''' <summary>
    ''' PageMode is passed to the procedure as tin_count, and Offset as int_offset. The procedure
    ''' decides which page these select.
    ''' </summary>
    Public Sub Pagination_GridView(Dgv As CustomDataGridView, Txt As ToolStripTextBox, Lbl As ToolStripMenuItem, PageMode As Integer, Optional Offset As Integer = 0)
        Try
            Dim totalrow As Integer
            ' The procedure must return two result sets. The first row of the first one holds the
            ' total row count in column 0 and the page number in column 1. The second result set
            ' holds the rows for the page.
            Dim ds As DataSet = GetProcedure(ProcedureName, "int_offset", Offset, "tin_count", PageMode, "var_column", ColumnName)
            totalrow = ds.Tables(0)(0)(0)
            Dim PageNo As Integer = ds.Tables(0)(0)(1)
            ' When PageMode is 3, the page box keeps the text it already had.
            If PageMode <> 3 Then
                Txt.Text = CStr(PageNo)
            End If
            Dgv.Rows.Clear()
            ' Values are copied by column position. The result rows need at least as many columns
            ' as the grid, and any surplus columns are ignored.
            ds.Tables(1).Rows.Cast(Of DataRow).ToList.ForEach(Sub(dr)
                                                                   Dgv.Rows.Add()
                                                                   For n As Integer = 0 To Dgv.ColumnCount - 1
                                                                       ' DBNull becomes an empty string, so grid cells
                                                                       ' never hold DBNull.
                                                                       Dgv.Item(n, Dgv.Rows.Count - 1).Value = IIf(dr(n).GetType.Name = "DBNull", "", dr(n))

                                                                   Next
                                                               End Sub)
            ' The label counts only the rows on this page, not the total returned by the
            ' procedure.
            If Dgv.RowCount > 0 Then
                Lbl.Text = "Record 1 of " & Dgv.RowCount & " in page " & Txt.Text
            Else
                Lbl.Text = "No record in page " & Txt.Text
            End If
        Catch ex As Exception
            ' Any error, including a missing result table or column, is shown through
            ' Loading_Message instead of being thrown. The grid keeps whatever was written before
            ' the failure.
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
            Return
        End Try
    End Sub

#End Region
#End Region

End Module
