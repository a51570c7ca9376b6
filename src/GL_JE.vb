' Declares the controls and form-level state of a Windows Forms window, and overrides Dispose so
' the designer's component container is released before the base form cleans up. The MySql client
' import is what lets a field hold an array of MySqlDataAdapter objects next to a single DataSet.
' Every control is declared WithEvents, so Handles clauses in this class can bind to its events.
Imports MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class GL_JE
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the components throws, so the
        ' form's own handles are still released.
        Try
            ' When disposing is False the call comes from finalization, and managed objects must
            ' not be touched. The Nothing check covers a form that never created a component
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields raise their events to handlers only while a control is assigned; replacing
    ''' the control moves the Handles bindings to the new instance.
    ''' </summary>
    Friend WithEvents DGV As CustomDataGridView
    Friend WithEvents M_NEW As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_DELETE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_IMP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_EXP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_CLOSE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_PRINT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_COPY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_ACTION As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents L_Id As System.Windows.Forms.Label
    Friend WithEvents T_ID As System.Windows.Forms.TextBox
    Friend WithEvents L_TransType As System.Windows.Forms.Label
    Friend WithEvents B_ID As System.Windows.Forms.Button
    Friend WithEvents B_L As System.Windows.Forms.Button
    Friend WithEvents B_F As System.Windows.Forms.Button
    Friend WithEvents B_P As System.Windows.Forms.Button
    Friend WithEvents L_Reference As System.Windows.Forms.Label
    Friend WithEvents T_REF As System.Windows.Forms.TextBox
    Friend WithEvents D_DATE As System.Windows.Forms.DateTimePicker
    Friend WithEvents L_DATE As System.Windows.Forms.Label
    Friend WithEvents L_Rem As System.Windows.Forms.Label
    Friend WithEvents T_REM As System.Windows.Forms.TextBox
    Friend WithEvents L_STATUS As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents M_SAVE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_ACTION_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_ACTION_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_COPY_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents M_COPY_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents T_MOD As System.Windows.Forms.TextBox
    Friend WithEvents T_TYPE As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents T_NUM As System.Windows.Forms.TextBox
    Friend WithEvents C_PREFIX As System.Windows.Forms.ComboBox
    Friend WithEvents T_CR_FUN As CustomTextBox
    Friend WithEvents T_CR As CustomTextBox
    Friend WithEvents T_DR As CustomTextBox
    Friend WithEvents T_DR_FUN As CustomTextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents B_GL_JE As System.Windows.Forms.Button
    Friend WithEvents B_RATE As System.Windows.Forms.Button
    Friend WithEvents L_RATE As Label

    Private CTRL As SYS_GEN.CTRL_KEYPRESS
    ''' <summary>
    ''' Boolean fields start False, so the form reads as unchanged until code sets this flag.
    ''' </summary>
    Private Changed As Boolean

    Friend WithEvents TXT_GRID As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The array is declared without a size, so it is Nothing until assigned or ReDim'd, and
    ''' indexing it earlier throws a NullReferenceException.
    ''' </summary>
    Private Da() As MySqlDataAdapter
    Private Ds As DataSet
    Private TableName As String
    Private Field As String
    Private OrderBy As String
    ''' <summary>
    ''' Cond and Ctr are likewise Nothing until assigned. Cond holds Object, so its elements may be
    ''' of any type.
    ''' </summary>
    Private Cond() As Object
    Private Ctr() As Control

    ''' <summary>
    ''' Dim at class level makes these fields Private, and each Integer starts at 0 until set.
    ''' </summary>
    Dim P_DEC_AMT_FOR As Integer
    Dim P_DEC_AMT_FUN As Integer
    Dim P_DEC_RATE_FOR As Integer

End Class
