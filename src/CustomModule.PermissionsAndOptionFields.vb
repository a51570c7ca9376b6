' Handles permission checks for the signed-in user, report display, the audit log, and the
' optional fields shown on a tab page. Each permission function returns True when the action must
' be blocked, after it has already shown the user a message, so callers only need to stop on True.
' The optional-field methods share one layout: LoadOptionField builds a FlowLayoutPanel named "FP"
' on the tab. The value, check, save and find methods all look up "FP" by that name, so
' LoadOptionField must run before any of them.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json
Imports System.Text
Imports System.IO

Partial Public Module CustomModule

    ''' <summary>
    ''' Returns True, after warning, when the user may not set the sale representative to pEmpID.
    ''' Nothing is blocked unless the current user is linked to an employee whose tin_rep is 1. In
    ''' that case, choosing a different employee (compared case-insensitively) is blocked if a role
    ''' row for module "MEU" has tin_per1 = 1.
    ''' </summary>
    Public Function MyCheckEmployee(ByVal pEmpID As String) As Boolean
        Dim dt, dt1 As DataTable

        ' One column is fetched: the user's employee id, or '' through COALESCE. It is fetched
        ' only when that employee is flagged as a representative, so an empty table means the
        ' check does not apply.
        dt = GetTable("ame_user T1 LEFT JOIN ame_mt_emp T2 ON T1.var_empid = T2.var_id", _
                                  "COALESCE(T1.var_empid, '')", Nothing, _
                                  New Object() {"T1.var_id", "=", UID, _
                                  "AND", _
                                  "COALESCE(T2.tin_rep, 0)", "=", 1}, Nothing, Nothing)

        If dt.Rows.Count > 0 Then
            If pEmpID.ToLower <> dt(0)(0).ToString.ToLower Then
                dt1 = GetTable("ame_user_per_oth T1 LEFT JOIN ame_user_role T2 ON T1.int_id = T2.int_id", _
                                  "T1.int_id", Nothing, _
                                  New Object() {"T2.var_id", "=", UID, _
                                  "AND", _
                                  "T1.var_modid", "=", "MEU", _
                                  "AND", _
                                  "T1.tin_per1", "=", 1}, Nothing, Nothing)
                If dt1.Rows.Count > 0 Then
                    MsgBox("You don't have permission to change sale representative. Ask your administrator to grant you this permission.", MsgBoxStyle.Exclamation, AppMsg)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The presence of an "HCI" row with tin_per1 = 1 for any of the user's roles is what blocks
    ''' the action. No matching row returns False.
    ''' </summary>
    Public Function MyPermissionHideCost() As Boolean
        Dim dt As DataTable

        dt = GetTable("ame_user_per_oth T1 LEFT JOIN ame_user_role T2 ON T1.int_id = T2.int_id", _
                            "T1.int_id", Nothing, _
                            New Object() {"T2.var_id", "=", UID, _
                            "AND", _
                            "T1.var_modid", "=", "HCI", _
                            "AND", _
                            "COALESCE(T1.tin_per1, 0)", "=", 1}, Nothing, Nothing)
        If dt.Rows.Count > 0 Then
            MsgBox("Sorry, you don't have permission to perform this action. Please ask your administrator to grant you the permission.", MsgBoxStyle.Exclamation, AppMsg)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Asks the stored procedure to compare the main currency with the currency list. Exactly one
    ''' returned row is treated as a mismatch. Zero or several rows return False.
    ''' </summary>
    Public Function MyDisallowMultiCurrency(ByVal p_people As Enum_People, _
                                             ByVal p_currency_main As String, _
                                             ByVal p_currency_array As String) As Boolean

        Dim dt As DataTable = GetProcedure("AME_PRO_DISALLOW_MULTI_CUR", _
                                           "P1", p_currency_main, _
                                           "P2", p_currency_array).Tables(0)
        Dim type As String
        If dt.Rows.Count = 1 Then
            type = ""
            ' The people type only chooses the word used in the message. Any value other than
            ' these three leaves it empty.
            Select Case p_people
                Case Enum_People.VEN : type = "vendor"
                Case Enum_People.CUS : type = "customer"
                Case Enum_People.CASH : type = "cash/bank"
            End Select
            MsgBox("The currency of accounts must be the same currency of " & type & _
                   " or home currency.", MsgBoxStyle.Exclamation, AppMsg)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Loads the report file, points its first data connection at ConString, applies one discrete
    ''' value per parameter name, then hands the report to the viewer. RepVal(i) pairs with
    ''' RepPar(i) by position.
    ''' </summary>
    Public Sub AddParameter(ByVal RepViewer As CrystalDecisions.Windows.Forms.CrystalReportViewer, _
                       ByVal RepDoc As ReportDocument, _
                       ByVal RepPath As String, _
                       ByVal RepVal As ArrayList, _
                       ByVal RepPar() As String)

        Dim cpv As New CrystalDecisions.Shared.ParameterValues()
        Dim dpv As New CrystalDecisions.Shared.ParameterDiscreteValue()
        Dim i As Integer

        Try
            RepDoc.Load(RepPath)
            If RepDoc.DataSourceConnections.Count > 0 Then
                ' Integrated Security is turned off so the report logs on with the user and
                ' password passed to SetConnection below.
                Dim result As NameValuePair2 = RepDoc.DataSourceConnections.Item(0).LogonProperties.Cast(Of NameValuePair2).Where(Function(x) x.Name = "Integrated Security").FirstOrDefault
                If Not IsNothing(result) Then result.Value = False

                ' ConString is read by position, not by key. Parts 0 and 1 become "server:port",
                ' part 4 the database, part 2 the user and part 3 the password with apostrophes
                ' removed. Each part needs an "=". For example, "h=srv;p=3306;u=me;w='x';d=db"
                ' gives server "srv:3306", database "db", user "me" and password "x".
                Dim arr() As String = ConString.Split(";")
                Dim con = RepDoc.DataSourceConnections.Item(0)
                con.SetConnection( _
                  arr(0).Split("=")(1) & ":" & arr(1).Split("=")(1), _
                  arr(4).Split("=")(1), _
                  arr(2).Split("=")(1), _
                  arr(3).Split("=")(1).Replace("'", ""))
            End If

            RepDoc.VerifyDatabase()

            ' A count mismatch stops before any parameter is set, and the viewer is not updated.
            If RepVal.Count <> RepPar.Length Then
                Throw New Exception("Length of value and length must be the same.")
            Else
                For i = 0 To RepVal.Count - 1
                    dpv.Value = RepVal(i)
                    Dim dpf As ParameterFieldDefinitions = RepDoc.DataDefinition.ParameterFields
                    Dim dp As ParameterFieldDefinition = dpf.Item(RepPar(i))
                    ' Each parameter's current values are cleared first, so it ends up holding
                    ' exactly the one value from RepVal.
                    cpv = dp.CurrentValues
                    cpv.Clear()
                    cpv.Add(dpv)
                    dp.ApplyCurrentValues(cpv)
                Next
            End If

            RepViewer.ReportSource = RepDoc
            RepViewer.Refresh()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Writes one audit row: P3 is the record id, P1 and P2 are stored by their enum names, and the
    ''' current user is recorded.
    ''' </summary>
    Public Sub MyLog(ByVal P1 As ModuleType, ByVal P2 As ActionType, ByVal P3 As String)
        InsertTable("ame_user_log", _
                                "var_id", P3, _
                                "var_modid", P1.ToString, _
                                "var_actiontype", P2.ToString, _
                                "var_uid", UID)
    End Sub

    ''' <summary>
    ''' Returns True, after warning, when the user has no active role granting permission P2 on form
    ''' or report P3. A user named "ADMIN", in any letter case, is never blocked.
    ''' </summary>
    Public Function MyPermission(ByVal P1 As FrmRep, ByVal P2 As Permission, ByVal P3 As String) As Boolean

        If UCase(UID) = "ADMIN" Then Return False
        Dim sSQL As String
        Dim dt, a_dt As DataTable

        ' For a form, each Permission maps to one of the columns tin_per1 through tin_per10. For a
        ' report, only tin_per1 (View) is checked, whatever P2 is. Roles with tin_inactive other
        ' than 0 grant nothing.
        Select Case P1
            Case FrmRep.FRM
                sSQL = ""
                Select Case P2
                    Case Permission.VIEW : sSQL = "COALESCE(T2.tin_per1, 0)"
                    Case Permission.ADD : sSQL = "COALESCE(T2.tin_per2, 0)"
                    Case Permission.EDIT : sSQL = "COALESCE(T2.tin_per3, 0)"
                    Case Permission.DELETE : sSQL = "COALESCE(T2.tin_per4, 0)"
                    Case Permission.POST : sSQL = "COALESCE(T2.tin_per5, 0)"
                    Case Permission.REPOST : sSQL = "COALESCE(T2.tin_per6, 0)"
                    Case Permission.DELETE_POSTED : sSQL = "COALESCE(T2.tin_per7, 0)"
                    Case Permission.PRINT : sSQL = "COALESCE(T2.tin_per8, 0)"
                    Case Permission.IMPORT : sSQL = "COALESCE(T2.tin_per9, 0)"
                    Case Permission.EXPORT : sSQL = "COALESCE(T2.tin_per10, 0)"
                End Select
                dt = GetTable("ame_user_role T1 LEFT JOIN ame_user_per_frm T2 ON T1.int_id = T2.int_id LEFT JOIN ame_sys_role T3 ON T1.int_id = T3.int_id", _
                                  "T1.int_id", "T1.int_id LIMIT 1", _
                                  New Object() {"T1.var_id", "=", UID, _
                                  "AND", _
                                  "T2.var_modid", "=", P3, _
                                  "AND", _
                                  sSQL, "=", 1, _
                                  "AND", _
                                  "T3.tin_inactive", "=", 0}, Nothing, Nothing)
                ' A single matching row is enough to allow the action, which is why the query
                ' limits the result to one row.
                If dt.Rows.Count = 0 Then
                    MsgBox("You don't have permission to '" & P2.ToString & "' this form." & vbCrLf & _
                           "Ask your administrator to grant you this permission.", MsgBoxStyle.Exclamation, AppMsg)
                    Return True
                End If

            Case FrmRep.REP
                a_dt = GetTable("ame_user_role T1 LEFT JOIN ame_user_per_rep T2 ON T1.int_id = T2.int_id LEFT JOIN ame_sys_role T3 ON T1.int_id = T3.int_id", _
                                  "T1.int_id", "T1.int_id LIMIT 1", _
                                  New Object() {"T1.var_id", "=", UID, _
                                  "AND", _
                                  "T2.var_modid", "=", P3, _
                                  "AND", _
                                  "COALESCE(T2.tin_per1, 0)", "=", 1, _
                                  "AND", _
                                  "T3.tin_inactive", "=", 0}, Nothing, Nothing)
                If a_dt.Rows.Count = 0 Then
                    MsgBox("You don't have permission to 'View' this report." & vbCrLf & _
                           "Ask your administrator to grant you this permission.", MsgBoxStyle.Exclamation, AppMsg)
                    Return True
                End If
        End Select
        Return False

    End Function

    ''' <summary>
    ''' Fills the fields built by LoadOptionField with the values stored for form P1 and document
    ''' number P2. Fields are cleared first, so a field with no stored row does not keep the
    ''' previous document's value. Errors are shown as a message instead of being raised.
    ''' </summary>
    Public Sub LoadOptionFieldValue(ByVal TP As TabPage, _
                                    ByVal P1 As FIELD_FORM, _
                                    ByVal P2 As String)

        Try
            Dim XPANEL As New afPanel
            Dim dtVal As DataTable
            ClearValueOptionalField(TP)

            XPANEL.Tab = TP
            XPANEL.FP = TP.Controls.Item("FP")
            XPANEL.PN = Nothing
            dtVal = GetProcedure("AME_PRO_LOAD_MT_OF_VAL", _
                                 "P1", P1.ToString, _
                                 "P2", P2).Tables(0)

            dtVal.Rows.Cast(Of DataRow).ToList.ForEach(AddressOf XPANEL.ShowValue)

        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes every stored optional value for this form and document number, whichever fields they
    ''' belong to.
    ''' </summary>
    Public Sub DeleteOptionFieldValue(ByVal P1 As FIELD_FORM, _
                                      ByVal P2 As String)
        DeleteTable("ame_mt_of_value", _
                          "var_modid", "=", P1.ToString, _
                          "AND", _
                          "var_num", "=", P2)
    End Sub

    ''' <summary>
    ''' Runs chkData on every field definition that passes datCheck. Returns True when one is left
    ''' blank: the user is warned, the tab is brought to the front and the control is focused. If
    ''' the definitions cannot be loaded, it reports the error and returns the flag as it stood,
    ''' normally False.
    ''' </summary>
    Public Function CheckRequireOptionField(ByVal TP As TabPage, ByVal P1 As FIELD_FORM) As Boolean

        Dim chkPanel As New chkReqPanel
        Dim dt As DataTable
        chkPanel.tp = TP
        chkPanel.hasErr = False
        chkPanel.constName = ""
        chkPanel.ctrl = Nothing

        Try
            dt = GetProcedure("AME_PRO_LOAD_MT_OF", _
                              "P1", P1.ToString).Tables(0)
            dt.Rows.Cast(Of DataRow).ToList.Where(Function(X) datCheck(X)).ToList.ForEach(AddressOf chkPanel.chkData)

            If chkPanel.hasErr = True Then
                Loading_Message(MSG_TYPE.WAR, MSG_KEY.WAR_BLANK_OPT, chkPanel.constName)
                CType(chkPanel.tp.Parent, TabControl).SelectedTab = chkPanel.tp
                chkPanel.ctrl.Focus()
            End If

        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try

        Return chkPanel.hasErr
    End Function

    ''' <summary>
    ''' Works on the "FP" panel that LoadOptionField created. LoadOptionFieldValue calls it before
    ''' showing stored values.
    ''' </summary>
    Public Sub ClearValueOptionalField(ByVal TP As TabPage)
        Dim FP As FlowLayoutPanel = TP.Controls.Item("FP")
        ' Only panels whose TBL Tag is "SHOW" are reset (the panel Tag holds the field id). Every
        ' control in FP must be a Panel, or the cast throws.
        FP.Controls.Cast(Of Panel).Where(Function(X) X.Controls.Item("TBL").Tag = "SHOW").ToList.ForEach(AddressOf ClearFieldPanel)
    End Sub

    ''' <summary>
    ''' Builds the rows to save from the field definitions and the controls on TP. It then replaces
    ''' the stored values for form P1 and document number P2. Errors are reported as a message, not
    ''' raised.
    ''' </summary>
    Public Sub SaveOptionField(ByVal TP As TabPage, _
                               ByVal P1 As FIELD_FORM, _
                               ByVal P2 As String)

        Dim cb As MySqlCommandBuilder

        Dim ofPanel As New ofPanel
        ofPanel.var_num = P2
        ofPanel.var_modid = P1
        ofPanel.Tab = TP

        Try
            Da_OPT = MySqlDataAdapter({"ame_mt_of_value"}, "MT_OPT_VAL_SAVE", {"int_id = @int_id"}, Ds_OPT)
            Dim dt As DataTable = GetProcedure("AME_PRO_LOAD_MT_OF", _
                                               "P1", ofPanel.var_modid.ToString).Tables(0)

            ' Rows left from an earlier save in the shared Ds_OPT are dropped, so only this
            ' document's rows are written.
            Ds_OPT.Tables(0).Rows.Clear()
            dt.Rows.Cast(Of DataRow).ToList.ForEach(AddressOf ofPanel.SaveOptionField)
            ' Saving replaces the values rather than merging them. All stored values for this form
            ' and document number are deleted, and the rows built above are written back, in one
            ' transaction, so a failed write keeps the stored values.
            Using Ts As New Transactions.TransactionScope
                DeleteTable("ame_mt_of_value", _
                            "var_modid", "=", ofPanel.var_modid.ToString, _
                            "AND", _
                            "var_num", "=", ofPanel.var_num)

                ' AcceptChanges marks every row Unchanged. Which rows Update then writes depends
                ' on the row states ForEachSaveTable sets.
                Ds_OPT.Tables(0).AcceptChanges()
                Ds_OPT.Tables(0).Rows.Cast(Of DataRow).ToList.ForEach(AddressOf ForEachSaveTable)
                ' The command builder generates the insert, update and delete commands the adapter
                ' needs for Update, based on its select command.
                cb = New MySqlCommandBuilder(Da_OPT(0))
                Da_OPT(0).Update(Ds_OPT.Tables(0))
                Ts.Complete()
            End Using

        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the input control in column 1, row 0 of the field panel whose Tag equals int_id.
    ''' Returns Nothing when no panel matches, or when a panel Tag is not numeric, since that error
    ''' is caught and reported.
    ''' </summary>
    Public Function FindOptionFieldControl(ByVal TP As TabPage, ByVal int_id As Integer) As Control

        Dim _result As Control = Nothing
        Try
            Dim _FP As FlowLayoutPanel = TP.Controls.Item("FP")
            Dim _PN As Panel = _FP.Controls.Cast(Of Panel).Where(Function(x) CInt(x.Tag) = int_id).FirstOrDefault
            If Not IsNothing(_PN) Then
                Dim _TBL As MyTableLayoutPanel = _PN.Controls.Item("TBL")
                _result = _TBL.GetControlFromPosition(1, 0)
            End If
        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
        Return _result

    End Function

    ''' <summary>
    ''' Reads a field's value as text. Date and time pickers are formatted with fixed patterns
    ''' chosen by var_type. Any other type is read as a TextBox and trimmed. Returns "" when no
    ''' panel matches or the control has a different type.
    ''' </summary>
    Public Function FindOptionFieldValue(ByVal TP As TabPage, ByVal int_id As Integer, ByVal var_type As String) As String

        Dim _result As String = ""
        Try
            Dim _FP As FlowLayoutPanel = TP.Controls.Item("FP")
            Dim _PN As Panel = _FP.Controls.Cast(Of Panel).Where(Function(x) CInt(x.Tag) = int_id).FirstOrDefault
            If Not IsNothing(_PN) Then
                Dim _TBL As MyTableLayoutPanel = _PN.Controls.Item("TBL")
                Select Case var_type
                    Case "DATE TIME" : Dim _DAT As DateTime = CType(_TBL.GetControlFromPosition(1, 0), DateTimePicker).Value : _result = _DAT.ToString("dd-MMM-yyyy HH:mm:ss")
                    Case "DATE" : Dim _DAT As DateTime = CType(_TBL.GetControlFromPosition(1, 0), DateTimePicker).Value : _result = _DAT.ToString("dd-MMM-yyyy")
                    Case "TIME" : Dim _DAT As DateTime = CType(_TBL.GetControlFromPosition(1, 0), DateTimePicker).Value : _result = _DAT.ToString("HH:mm:ss")
                    Case Else : Dim _TXT As TextBox = CType(_TBL.GetControlFromPosition(1, 0), TextBox) : _result = _TXT.Text.Trim
                End Select
            End If
        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
        Return _result

    End Function

    ''' <summary>
    ''' ASCII counts one byte per character, and UTF-8 uses two to four bytes for each non-ASCII
    ''' one. So the counts differ only if the input holds a non-ASCII character: "abc" gives 3 and
    ''' 3, so False; "é" gives 1 and 2, so True.
    ''' </summary>
    Public Function IsUnicode(ByVal input As Object) As Boolean
        Return Encoding.ASCII.GetByteCount(input) <> Encoding.UTF8.GetByteCount(input)
    End Function

    ''' <summary>
    ''' Rebuilds the tab from scratch. All existing controls are removed, and a top-down "FP" panel
    ''' is added for AddField to fill with one field per definition row. Values are not loaded here;
    ''' LoadOptionFieldValue does that afterwards.
    ''' </summary>
    Public Sub LoadOptionField(ByVal TP As TabPage, ByVal P1 As FIELD_FORM)
        Dim XFP As New FieldForm
        XFP.Tab = TP

        Try
            Dim XIpanel As New FieldForm.FieldPanel
            XIpanel.Owner = XFP
            XIpanel.FP = New FlowLayoutPanel
            XIpanel.FP.Name = "FP"
            XIpanel.FP.Dock = DockStyle.Fill
            XIpanel.FP.FlowDirection = FlowDirection.TopDown
            XFP.Tab.Controls.Clear()
            XFP.Tab.Controls.Add(XIpanel.FP)

            Dim dtList As DataTable = GetProcedure("AME_PRO_LOAD_MT_OF", _
                                                   "P1", P1.ToString).Tables(0)

            dtList.Rows.Cast(Of DataRow).ToList.ForEach(AddressOf XIpanel.AddField)

        Catch ex As Exception
            Loading_Message(MSG_TYPE.ERR, MSG_KEY.ERR_EXC, ex.Message)
        End Try
    End Sub

End Module
