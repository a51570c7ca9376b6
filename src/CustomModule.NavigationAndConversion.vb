' Provides record navigation over a database table, builds MySQL data adapters from a stored
' procedure's column list, and supplies lenient number conversion and rounding, key-press filters
' for numeric text boxes, and a few lookups that fill form controls. Navigation keeps one row
' offset per screen in ARR_INDEX, in the slot picked by Index. MOVE_F, MOVE_L, MOVE_P and MOVE_N
' update that offset, with MOVE_L and MOVE_N asking MaxRow for the highest offset, and then call
' Pagination, which fetches one row and copies its columns into the controls in order.
' MySqlDataAdapter depends on MySqlColumn returning three lists per result table and reads them by
' multiples of three. The conversion helpers return 0, False or a formatted zero instead of
' throwing on non-numeric input.
Partial Public Module CustomModule

#Region "     *** NAVIGATION AND SEARCH DATA IN DATABASE SECTION ***"
    ''' <summary>
    ''' Fetches a single row through GetTable and copies column Idx into Ctr(Idx), so Ctr must hold
    ''' at least as many controls as Field selects, in the same order. If no row comes back, every
    ''' control keeps its old content.
    ''' </summary>
    Public Sub Pagination(ByVal MT As MoveType, ByVal TableName As String, ByVal Field As String, ByVal OrderBy As String, ByVal Index As OFFSET, ByVal Ctr() As Control, Optional ByVal Cond() As Object = Nothing, Optional ByVal IndexAliasTable As Integer = 0)
        Dim Dt As DataTable
        Dim Dr As DataRow
        Dim Sort As String = ""

        Select Case MT
            Case MoveType.MOVE_L
                ' The last row is found by reversing the sort rather than by offset, so it is
                ' correct even if rows changed after MaxRow counted them.
                Sort = OrderBy & " DESC LIMIT 1"

            Case MoveType.MOVE_F
                Sort = OrderBy & " ASC LIMIT 1"

            Case Else
                ' Example: with ARR_INDEX(Index) = 3 the suffix is "OrderBy ASC LIMIT 1 OFFSET 3",
                ' which returns the fourth row.
                Sort = OrderBy & " ASC LIMIT 1 OFFSET " & ARR_INDEX(Index)

        End Select

        Dt = CustomModule.GetTable(TableName, Field, Sort, Cond, Nothing, Nothing)

        If Dt.Rows.Count > 0 Then
            Dr = Dt(0)
            For Idx As Integer = 0 To Dt.Columns.Count - 1
                If TypeOf (Ctr(Idx)) Is TextBox Or TypeOf (Ctr(Idx)) Is Label Then
                    Ctr(Idx).Text = Dr.Item(Idx)
                ElseIf TypeOf (Ctr(Idx)) Is DateTimePicker Then
                    Dim DTP As DateTimePicker = TryCast(Ctr(Idx), DateTimePicker)
                    ' A null or non-date value unchecks the picker and leaves its Value alone, so
                    ' the checked state shows whether the row held a date.
                    If IsDBNull(Dr.Item(Idx)) Then
                        DTP.Checked = False
                    Else
                        If IsDate(Dr.Item(Idx)) Then
                            DTP.Checked = True
                            DTP.Value = Dr.Item(Idx)
                        Else
                            DTP.Checked = False
                        End If
                    End If
                ElseIf TypeOf (Ctr(Idx)) Is ComboBox Then
                    Dim CBO As ComboBox = TryCast(Ctr(Idx), ComboBox)
                    If Not IsNothing(CBO.DataSource) Then
                        ' For a bound combo, a null or empty value selects the item whose value is
                        ' "0".
                        CBO.SelectedValue = If(IsDBNull(Dr.Item(Idx)), "0", If(Dr.Item(Idx).ToString = "", "0", Dr.Item(Idx)))
                    Else
                        With CBO
                            ' Clearing first means that if SelectedItem finds no matching item,
                            ' the combo shows blank rather than the previous record's choice.
                            .Text = ""
                            .SelectedIndex = -1
                            .SelectedItem = Dr.Item(Idx)
                        End With
                    End If
                ElseIf TypeOf (Ctr(Idx)) Is CheckBox Then
                    Dim CBX As CheckBox = TryCast(Ctr(Idx), CheckBox)
                    ' The column must hold something convertible to Boolean, such as a tinyint 0
                    ' or 1.
                    CBX.Checked = Dr.Item(Idx)
                ElseIf TypeOf (Ctr(Idx)) Is RadioButton Then
                    Dim RDO As RadioButton = TryCast(Ctr(Idx), RadioButton)
                    RDO.Checked = Dr.Item(Idx)
                End If
            Next Idx
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest zero-based offset: the row count minus one, or 0 for an empty table.
    ''' Example: 10 matching rows give 9.
    ''' </summary>
    Public Function MaxRow(ByVal TableName As String, ByVal Field As String, Optional ByVal Cond() As Object = Nothing, Optional ByVal IndexAliasTable As Integer = 0) As Integer
        Dim Dt As DataTable
        Dim Str() As String
        Dim strAliasTable As String = ""
        If IndexAliasTable <> 0 Then
            strAliasTable = TableName
        Else
            ' With IndexAliasTable at 0, only the first table is counted, keeping a short alias if
            ' the second word is three characters or fewer. For example, "ame_user T1 LEFT JOIN
            ' ame_mt_emp T2 ON ..." becomes "ame_user T1", so conditions prefixed with T1 still
            ' resolve.
            Str = TableName.Split(" ")
            If Str.Length > 1 Then
                If Str(1).Length <= 3 Then
                    strAliasTable = " " & Str(IndexAliasTable + 1)
                End If
            End If
            strAliasTable = Str(0) & strAliasTable
        End If

        Dt = CustomModule.GetTable(strAliasTable, "COUNT(0)", Nothing, Cond, Nothing, Nothing)
        Return If(Dt(0).Item(0) > 0, Dt(0).Item(0) - 1, 0)
    End Function

    Public Sub MOVE_F(ByVal TableName As String, ByVal Field As String, ByVal OrderBy As String, ByVal Index As OFFSET, ByVal Ctr() As Control, Optional ByVal Cond() As Object = Nothing, Optional ByVal IndexAliasTable As Integer = 0)
        ' Resetting to 0 makes later MOVE_N and MOVE_P calls step from the first row.
        ARR_INDEX(Index) = 0
        Call Pagination(MoveType.MOVE_F, TableName, Field, OrderBy, Index, Ctr, Cond, IndexAliasTable)
    End Sub

    Public Sub MOVE_L(ByVal TableName As String, ByVal Field As String, ByVal OrderBy As String, ByVal Index As OFFSET, ByVal Ctr() As Control, Optional ByVal Cond() As Object = Nothing, Optional ByVal IndexAliasTable As Integer = 0)
        ' Storing the highest offset lets a following MOVE_P step back from the last row.
        ARR_INDEX(Index) = MaxRow(TableName, Field, Cond, IndexAliasTable)
        Call Pagination(MoveType.MOVE_L, TableName, Field, OrderBy, Index, Ctr, Cond, IndexAliasTable)
    End Sub

    Public Sub MOVE_P(ByVal TableName As String, ByVal Field As String, ByVal OrderBy As String, ByVal Index As OFFSET, ByVal Ctr() As Control, Optional ByVal Cond() As Object = Nothing, Optional ByVal IndexAliasTable As Integer = 0)
        ' Clamps at the first row. An offset of 0 becomes 1 and then 0 again, so the first row is
        ' shown again; an offset of 5 becomes 4.
        ARR_INDEX(Index) = If(ARR_INDEX(Index) > 0, ARR_INDEX(Index), 1)
        ARR_INDEX(Index) -= 1
        Call Pagination(MoveType.MOVE_P, TableName, Field, OrderBy, Index, Ctr, Cond, IndexAliasTable)
    End Sub

    Public Sub MOVE_N(ByVal TableName As String, ByVal Field As String, ByVal OrderBy As String, ByVal Index As OFFSET, ByVal Ctr() As Control, Optional ByVal Cond() As Object = Nothing, Optional ByVal IndexAliasTable As Integer = 0)
        Dim MX As Integer
        MX = MaxRow(TableName, Field, Cond, IndexAliasTable)
        ' Clamps at the last row. With MX = 9, an offset of 9 becomes 8 and then 9 again, while 4
        ' becomes 5. With MX = 0, the offset goes to -1 and back to 0.
        ARR_INDEX(Index) = If(ARR_INDEX(Index) < MX, ARR_INDEX(Index), MX - 1)
        ARR_INDEX(Index) += 1
        Call Pagination(MoveType.MOVE_N, TableName, Field, OrderBy, Index, Ctr, Cond, IndexAliasTable)
    End Sub

    ''' <summary>
    ''' Runs the stored procedure with three parameters and returns the first cell of its first
    ''' table less one. A result of 1 gives 0, the zero-based form that OFFSET in Pagination uses.
    ''' </summary>
    Public Function INDEX_NUM(ByVal P1 As String, ByVal P2 As String, Optional ByVal P3 As String = "") As Integer
        Dim Ds As DataSet
        Dim SPName As String = "AME_PRO_ROW_NUM"
        Ds = CustomModule.GetProcedure(SPName, _
                                       "P1", P1, _
                                       "P2", P2, _
                                       "P3", P3)
        Return Ds.Tables(0)(0).Item(0) - 1
    End Function

#End Region

#Region "         *** LOAD ADAPTER SECTION ***"

    ''' <summary>
    ''' Keys is the prefix of a column name before its first underscore, so "var_name" gives "var".
    ''' "tin" maps to Int32, and any unknown prefix falls back to VarChar.
    ''' </summary>
    Public Function DbType(ByVal Keys As String) As MySql.Data.MySqlClient.MySqlDbType
        Select Case Keys
            Case "tex"
                Return MySql.Data.MySqlClient.MySqlDbType.Text
            Case "var"
                Return MySql.Data.MySqlClient.MySqlDbType.VarChar
            Case "dec"
                Return MySql.Data.MySqlClient.MySqlDbType.Decimal
            Case "dou"
                Return MySql.Data.MySqlClient.MySqlDbType.Double
            Case "int", "tin"
                Return MySql.Data.MySqlClient.MySqlDbType.Int32
            Case "dat"
                Return MySql.Data.MySqlClient.MySqlDbType.DateTime
            Case "datt"
                Return MySql.Data.MySqlClient.MySqlDbType.DateTime
            Case Else
                Return MySql.Data.MySqlClient.MySqlDbType.VarChar
        End Select
    End Function

    ''' <summary>
    ''' Must stay in step with DbType so each DataTable column's type matches the parameter bound to
    ''' it. Unknown prefixes fall back to String, as DbType falls back to VarChar.
    ''' </summary>
    Public Function VBType(ByVal Keys As String) As Type
        Select Case Keys
            Case "tex", "var"
                Return GetType(String)
            Case "dec"
                Return GetType(Decimal)
            Case "dou"
                Return GetType(Double)
            Case "int", "tin"
                Return GetType(Int32)
            Case "dat"
                Return GetType(DateTime)
            Case "datt"
                Return GetType(DateTime)
            Case Else
                Return GetType(String)
        End Select
    End Function

    ''' <summary>
    ''' Only the column names of the procedure's result tables are used; their rows are ignored.
    ''' </summary>
    Public Function MySqlColumn(ByVal KeyWord As String) As List(Of List(Of String))
        Dim SpName As String = "AME_PRO_LOAD_ADAPTER"
        Dim Ds As DataSet
        Dim LS As List(Of List(Of String))
        Ds = CustomModule.GetProcedure(SpName, _
                                       "P1", KeyWord)
        LS = New List(Of List(Of String))
        ' Each result table adds three lists in this order: the type prefix of each column name (the
        ' text before the first underscore, as DbType and VBType read it), the column names, then
        ' the column names again.
        For Idx As Integer = 0 To Ds.Tables.Count - 1
            Dim LS2, LS3 As List(Of String)
            LS2 = Ds.Tables(Idx).Columns.Cast(Of DataColumn).Select(Function(Col) Col.ColumnName).ToList
            LS3 = New List(Of String)
            ' "dec_price" gives "dec". A name without an underscore yields the whole name, which
            ' DbType maps to VarChar unless it equals a known key.
            LS2.ForEach(Sub(COL) LS3.Add(COL.Split("_"c)(0)))
            LS.Add(LS3)
            LS.Add(LS2)
            LS.Add(Ds.Tables(Idx).Columns.Cast(Of DataColumn).Select(Function(Col) Col.ColumnName).ToList)
        Next Idx
        Return LS
    End Function

    ''' <summary>
    ''' Builds one adapter per entry in Tables, pairing Tables(Idx) with the procedure's result
    ''' table Idx. It also replaces the caller's Ds with a new DataSet whose tables carry the
    ''' matching columns. Each command gets its own new connection from ConString.
    ''' </summary>
    Public Function MySqlDataAdapter(ByVal Tables() As String, ByVal KeyWord As String, ByVal Cond() As String, ByRef Ds As DataSet) As MySql.Data.MySqlClient.MySqlDataAdapter()
        Dim LSS As List(Of List(Of String))
        Dim TMP_Da() As MySql.Data.MySqlClient.MySqlDataAdapter
        Dim LoopTo As Integer
        Dim NameIdx, TypeIdx As Integer

        '@ GET THE MySqlDbType
        '@ AND DATATYPE
        LSS = MySqlColumn(KeyWord)

        '@ GET THE LOOP LENGTH FROM TABLES
        LoopTo = Tables.Length - 1

        ReDim TMP_Da(LoopTo)

        Ds = New DataSet()
        For Idx As Integer = 0 To LoopTo

            '@ FILL THE TABLES TO DS AND GET IT INDEX OF Idx
            Ds.Tables.Add(Tables(Idx), Idx)

            TMP_Da(Idx) = New MySql.Data.MySqlClient.MySqlDataAdapter()

            '@ BEGIN FOR INSERT STARTEGY DESIGN
            TMP_Da(Idx).InsertCommand = New MySql.Data.MySqlClient.MySqlCommand()

            '@ CONSTANTS FOR LOADING COLUMN NAME AND COLUMN TYPE IN LSS
            NameIdx = Idx * 3 + 2
            ' Example: for the second table (Idx = 1), TypeIdx is 3 and NameIdx is 5, the second
            ' copy of that table's column names.
            TypeIdx = Idx * 3
            ' The select lists the same columns as the insert and update, so filled rows line up
            ' with the DataTable columns built below.
            TMP_Da(Idx).SelectCommand = New MySql.Data.MySqlClient.MySqlCommand("SELECT " & String.Join(",", LSS(NameIdx)) & " FROM " & Tables(Idx), New MySql.Data.MySqlClient.MySqlConnection(ConString))

            With TMP_Da(Idx).InsertCommand
                '@ SET NEW CONNECTION
                .Connection = New MySql.Data.MySqlClient.MySqlConnection(ConString)
                '@ NO LIMIT OF TIME OUT
                .CommandTimeout = 0
                '@ SET INSERT SQL COMMAND
                .CommandText = "INSERT INTO " & Tables(Idx) & "(" & String.Join(",", LSS(NameIdx)) & ") VALUES (@" & String.Join(",@", LSS(NameIdx)) & ")"
                For Each ID As String In LSS(NameIdx)
                    Dim Parameter, DV As String
                    Parameter = "@" & ID
                    ' DV is the column name itself. IndexOf returns the first match, so a repeated
                    ' name would take the type of its first occurrence.
                    DV = LSS(NameIdx).Item(LSS(NameIdx).IndexOf(ID))
                    '@ GET THE DB TYPE
                    '@ LSS(TypeIdx).IndexOf(ID) <- INDEX OF DB TYPE CORRESPOND TO COLUMN NAME LSS(NameIdx)
                    .Parameters.Add(Parameter, DbType(LSS(TypeIdx).Item(LSS(NameIdx).IndexOf(ID))))
                    ' SourceColumn binds the parameter to the same-named DataTable column, so
                    ' Update reads each row's value from there.
                    .Parameters.Item(Parameter).SourceColumn = DV
                    '@ ADD COLUMN NAME TO DATASET <DS>
                    Ds.Tables(Idx).Columns.Add(DV, VBType(LSS(TypeIdx).Item(LSS(NameIdx).IndexOf(ID))))
                Next ID
            End With
            '@ END FOR INSERT STARTEGY DESIGN
            '-----------------------------------------------------------------------------------


            '@ BEGIN FOR UPDATE STARTEGY DESIGN

            TMP_Da(Idx).UpdateCommand = New MySql.Data.MySqlClient.MySqlCommand()

            With TMP_Da(Idx).UpdateCommand
                '@ SET NEW CONNECTION
                .Connection = New MySql.Data.MySqlClient.MySqlConnection(ConString)
                '@ NO LIMIT OF TIME OUT
                .CommandTimeout = 0
                '@ FIND LSS(NameIdx)
                Dim LSC As List(Of String) = LSS(NameIdx).ToList()
                '@ INITIALIZE LSC TO SETTED FIELD NAME
                Dim LSC2 As List(Of String) = New List(Of String)()
                ' Produces one "col=@col" pair per column for the SET list.
                LSC.ForEach(Sub(ColumnName As String)
                                LSC2.Add(ColumnName & "=@" & ColumnName)
                            End Sub)
                '@ SET UPDATE SQL COMMAND
                .CommandText = "UPDATE " & Tables(Idx) & " SET " & String.Join(",", LSC2) & (If(Cond.Length > 0, " WHERE " & Cond(Idx), ""))
                ' Same parameter names and types as the insert. The DataTable columns were already
                ' added in the insert loop, so they are not added again.
                For Each ID As String In LSS(NameIdx)
                    Dim Parameter, DV As String
                    Parameter = "@" & ID
                    DV = LSS(NameIdx).Item(LSS(NameIdx).IndexOf(ID))
                    .Parameters.Add(Parameter, DbType(LSS(TypeIdx).Item(LSS(NameIdx).IndexOf(ID))))
                    .Parameters.Item(Parameter).SourceColumn = DV
                Next ID
            End With
        Next Idx
        '@ END FOR UPDATE STARTEGY DESIGN
        '-----------------------------------------------------------------------------------

        Return TMP_Da
    End Function
#End Region

#Region "         *** SUPER DOUBLE/INTEGER/BOOLEAN SECTION ***"

    ''' <summary>
    ''' Any conversion failure gives False. Numbers are True when non-zero and "True"/"False"
    ''' strings parse, but the string "1" fails to convert and so returns False.
    ''' </summary>
    Public Function ToBoolean(ByVal Num As Object) As Boolean
        Try
            Return Convert.ToBoolean(Num)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ToDoubleNoRound(ByVal Num As Object) As Double
        If IsNumeric(Num) Then
            Return Num
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Converting from a Double rounds to the nearest even integer, so 2.5 gives 2 and 3.5 gives 4.
    ''' A numeric value beyond the Integer range still throws.
    ''' </summary>
    Public Function ToInteger(ByVal Num As Object) As Integer
        If IsNumeric(Num) Then
            Return Num
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' A non-negative Dec rounds by formatting with "N" and converting the string back. A negative
    ''' Dec rounds to tens, hundreds and so on: with Dec = -2, 1234 / 100 = 12.34 rounds to 12, then
    ''' 12 * 100 = 1200.
    ''' </summary>
    Public Function ToDouble(ByVal Num As Object, Optional ByVal Dec As Integer = 2) As Double
        Dim Numeric As Decimal
        If Not IsNumeric(Num) Then
            Return 0
        End If
        ' A Double NaN passes IsNumeric, so it is caught here.
        If Double.IsNaN(Num) Then
            Return 0
        End If
        If Dec >= 0 Then
            Return Format(CDbl(Num), "N" & CStr(Dec))
        End If
        Numeric = CDec(Math.Pow(10, -Dec))
        Return ToDouble(Num / Numeric, 0) * CDbl(Numeric)
    End Function

    Public Function ToDoubleRoundUp(ByVal Num As Object, Optional ByVal Dec As Integer = 2) As Double
        Dim Numeric As Decimal
        If Not IsNumeric(Num) Then
            Return 0
        End If
        If Double.IsNaN(Num) Then
            Return 0
        End If
        ' Working in Decimal avoids binary error: as a Double, 1.1 * 100 is just above 110 and
        ' would round up to 111. Example with Dec = 2: 1.231 becomes 123.1, its ceiling is 124,
        ' giving 1.24. With Dec = -1: 123 becomes 12.3, its ceiling is 13, giving 130. Negative
        ' values move toward zero, so -1.239 gives -1.23.
        Numeric = CDec(Math.Pow(10, If(Dec < 0, -Dec, Dec)))
        If Dec < 0 Then
            Return Math.Ceiling(CDec(Num) / Numeric) * Numeric
        Else
            Return Math.Ceiling(CDec(Num) * Numeric) / Numeric
        End If
    End Function

    Public Function ToDoubleRoundDown(ByVal Num As Object, Optional ByVal Dec As Integer = 2) As Double
        Dim Numeric As Decimal
        If Not IsNumeric(Num) Then
            Return 0
        End If
        If Double.IsNaN(Num) Then
            Return 0
        End If
        ' Floor moves toward negative infinity. With Dec = 2, 1.239 gives 1.23 while -1.231 gives
        ' -1.24.
        Numeric = CDec(Math.Pow(10, If(Dec < 0, -Dec, Dec)))
        If Dec < 0 Then
            Return Math.Floor(CDec(Num) / Numeric) * Numeric
        Else
            Return Math.Floor(CDec(Num) * Numeric) / Numeric
        End If
    End Function

    Public Function ToDoubleFormat(ByVal Num As Object, Optional ByVal Dec As Integer = 2) As String
        ' The "N" format needs a non-negative precision, so Dec is clamped. Non-numeric or NaN
        ' input formats as zero, for example "0.00" when Dec is 2.
        If Dec < 0 Then Dec = 0
        If Not IsNumeric(Num) Then
            Return Format(0, "N" & CStr(Dec))
        End If
        If Double.IsNaN(Num) Then
            Return Format(0, "N" & CStr(Dec))
        End If
        Return Format(CDbl(Num), "N" & CStr(Dec))
    End Function

#End Region

#Region "         *** INTEGRATION TEXTBOX WITH SUPER DOUBLE/INTEGER FUNCTION SECTION ***"

    ''' <summary>
    ''' DBNull, Nothing and empty strings all give Def. Any other value is returned as text, so 5
    ''' gives "5".
    ''' </summary>
    Public Function NullOK(ByVal Str As Object, Optional ByVal Def As String = "") As String
        Return If(IsDBNull(Str), Def, If(String.IsNullOrEmpty(Str), Def, Str.ToString))
    End Function

    ''' <summary>
    ''' Num is ByRef, so the caller's string also loses its commas. Val reads only the leading
    ''' number: "1,234.5" gives 1234.5, "12abc" gives 12, and "" gives 0.
    ''' </summary>
    Public Function ToDFNum(ByRef Num As String) As Double
        'REMOVE [COMMA] AND CONVERT VAL
        Num = Replace(Num, ",", "")
        Return Val(Num)
    End Function

    ''' <summary>
    ''' KeyPress filter for decimal boxes. It accepts digits, backspace (Chr(8)) and a period, and
    ''' suppresses every other key.
    ''' </summary>
    Public Sub DoubleInput(ByVal e As System.Windows.Forms.KeyPressEventArgs, t As System.Windows.Forms.TextBox)
        Dim GO As Boolean
        GO = Char.IsDigit(e.KeyChar) Or e.KeyChar = Chr(8) Or e.KeyChar = "."
        If GO = True Then
            e.Handled = False
            GO = e.KeyChar = "." Or e.KeyChar = "0"
            If GO = True Then
                ' A fully selected box is cleared so the typed key replaces its content. An empty
                ' box also matches here, since both lengths are 0.
                If t.SelectionLength = t.TextLength Then
                    t.Text = ""
                End If
                If t.TextLength = 0 Then
                    ' In an empty box, both "0" and "." leave "0." with the caret at the end. The
                    ' "0" is suppressed here; the "." is suppressed by the duplicate-period check
                    ' below.
                    t.Text = "0."
                    t.Select(t.TextLength, 0)
                    If e.KeyChar = "0" Then
                        e.Handled = True
                    End If
                Else
                    ' Blocks a zero typed before existing digits, so no leading zero is formed.
                    If t.SelectionStart = 0 Then
                        GO = e.KeyChar = "0"
                        If GO = True Then
                            e.Handled = True
                        End If
                    End If
                    ' A box holding just "0" becomes "0." instead of "00" or a second period.
                    If t.Text = "0" Then
                        t.Text = "0."
                        t.Select(t.TextLength, 0)
                        e.Handled = True
                    End If
                End If
                If e.KeyChar = "." Then
                    ' Rejects a second period.
                    GO = t.Text.IndexOf(".") <> -1
                    If GO = True Then
                        e.Handled = True
                    End If
                End If
            Else
                ' Reached for digits 1 to 9 and backspace. A digit typed into a box holding "0"
                ' becomes a decimal digit, so typing 5 gives "0.5".
                GO = e.KeyChar <> Chr(8)
                If GO = True Then
                    If t.SelectionLength = t.TextLength Then
                        t.Text = ""
                    Else
                        If t.Text = "0" Then
                            t.Text = "0."
                            t.Select(t.TextLength, 0)
                        End If
                    End If
                End If
            End If
        Else
            e.Handled = True
        End If
    End Sub

    Public Sub IntegerInput(ByVal e As System.Windows.Forms.KeyPressEventArgs, t As System.Windows.Forms.TextBox)
        ' Char.IsNumber also accepts non-ASCII numeric characters such as superscript digits.
        If Char.IsNumber(e.KeyChar) Or e.KeyChar = Chr(8) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

#End Region

#Region "               *** DATE TIME SECTION ***"
    Public Function ToDateTime(ByVal P1 As Date) As Date
        ' Keeps P1's date and takes the hour, minute and second from the current clock, with
        ' milliseconds set to zero.
        Return New Date(P1.Year, P1.Month, P1.Day, Now.Hour, Now.Minute, Now.Second)
    End Function

    ''' <summary>
    ''' Returns True if GetTable finds any row matching Cond and, unless ShowMsg is False, shows the
    ''' existing-record warning built from Msg.
    ''' </summary>
    Public Function Exist(ByVal TableName As String, ByVal ColumnName As String, ByVal Cond() As Object, ByVal Msg() As String, Optional ShowMsg As Boolean = True) As Boolean
        Dim Dt As DataTable
        Dt = CustomModule.GetTable(TableName, ColumnName, Nothing, Cond, Nothing, Nothing)
        If Dt.Rows.Count > 0 Then
            If ShowMsg Then Call Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_EXIST, Msg)
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Load QOH"
    ''' <summary>
    ''' The procedure's first table must have at least two rows and two columns, and L at least four
    ''' labels. The labels are filled column by column: L(0) and L(1) from the first column, L(2)
    ''' and L(3) from the second.
    ''' </summary>
    Public Sub MyLoadQOH( _
                         ByVal P1 As String, _
                         ByVal P2 As String, _
                         ByVal P3 As String, _
                         ParamArray L() As Label)
        Dim SPName As String = "AME_PRO_LOAD_QOH"
        Dim Dt As DataTable
        Dt = CustomModule.GetProcedure(SPName, _
                               "P1", P1, _
                               "P2", P2, _
                               "P3", P3).Tables(0)
        L(0).Text = Dt(0).Item(0)
        L(1).Text = Dt(1).Item(0)
        L(2).Text = Dt(0).Item(1)
        L(3).Text = Dt(1).Item(1)
    End Sub

#End Region

#Region "LOAD EMPLOYEE"
    ''' <summary>
    ''' Looks up the current user's employee id and name. The COALESCE on tin_rep makes users with
    ''' no linked employee count as 0, so they match nothing and T(0) and T(1) stay unchanged.
    ''' </summary>
    Public Sub MyLoadEmployee(ByVal ParamArray T() As TextBox)
        Dim Tbl As String = "ame_user T1 LEFT JOIN ame_mt_emp T2 ON T1.var_empid = T2.var_id"
        Dim Fld As String = "COALESCE(T1.var_empid, ''), COALESCE(T2.var_name, '')"
        Dim Dt As DataTable
        Dt = CustomModule.GetTable(Tbl, Fld, Nothing, {"T1.var_id", "=", UID, "AND", "COALESCE(T2.tin_rep, 0)", "=", 1}, Nothing, Nothing)
        If Dt.Rows.Count > 0 Then
            T(0).Text = Dt(0).Item(0)
            T(1).Text = Dt(0).Item(1)
        End If
    End Sub
#End Region
End Module
