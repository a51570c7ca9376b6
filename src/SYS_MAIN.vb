Namespace Global.SYSMAIN
    ''' <summary>
    ''' The main MDI window: a sidebar (ctrCustomTree) lists the screens of this library and, under
    ''' "OW", the open windows. IP and Port name the alert server; an empty IP means none.
    ''' </summary>
    Public Class SYS_MAIN
        Inherits Form

        Public WithEvents Tree As New CustomClass.ctrCustomTree With {.Dock = DockStyle.Left, .Width = 240, .ShowCheckBox = False}
        Public ReadOnly IP As String, Port As String
        ''' <summary>The screens of the sidebar: form class name and caption.</summary>
        Private ReadOnly Screens As String(,) = {{"GL_JE", "Make Journal Entry"}, {"POST", "Post Transactions"}}

        Public Sub New(IP As String, Port As String)
            Me.IP = IP
            Me.Port = Port
            IsMdiContainer = True
            WindowState = FormWindowState.Maximized
            Size = New Size(1280, 800)
            Tree.BackColor = Color.FromArgb(34, 43, 53)
            Tree.Textcolor = Color.White
            Tree.Normalcolor = Color.FromArgb(34, 43, 53)
            Tree.OnHovercolor = Color.FromArgb(222, 37, 37)
            Tree.OnHoverTextColor = Color.White
            Tree.Activecolor = Color.FromArgb(222, 37, 37)
            Tree.ItemHeight = 36
            Tree.SubMenuSpace = 16
            Tree.TextFont = New Font("Arial", 10)
            Controls.Add(Tree)
            Tree.AddItem("", "OW", "Open Windows", "", "", "", "", False, "")
            Tree.AddItem("", "REM", "Reminders", "", "", "", "", False, "")
            CustomClass.MyLabelReminder = Tree.GetItem("REM").L_NUM
            CustomClass.MyLabelReminder.Text = ""
            For i As Integer = Screens.GetLength(0) - 1 To 0 Step -1
                Tree.AddItem("", Screens(i, 0), Screens(i, 1), "", "", "", "", True, Screens(i, 0))
            Next
        End Sub

        ''' <summary>The link to the alert server, opened when the window loads and IP is given.</summary>
        Private WithEvents Alert As CustomClass.ClientSocket

        ''' <summary>
        ''' Asks the alert server for this user's reminders (the Open documents, AME_PRO_ALERT_REM). A
        ''' failed connection only raises ConnectionFail, so the window works on and REM stays empty.
        ''' </summary>
        Private Sub SYS_MAIN_Load(sender As Object, e As EventArgs) Handles Me.Load
            If IP = "" Then Exit Sub
            Dim Con As New Data.Common.DbConnectionStringBuilder With {.ConnectionString = CustomClass.ConString}
            Alert = New CustomClass.ClientSocket(IP, Port)
            Alert.Send(New CustomClass.SocketData With {.status = "Login", .dbName = Con("database"), .uID = CustomClass.UID,
                       .subData = New List(Of CustomClass.SocketSubData) From {New CustomClass.SocketSubData With {.modules = "REM", .sp = "AME_PRO_ALERT_REM"}}})
        End Sub

        ''' <summary>Each SocketResult comes on a socket thread; its amt is shown on the UI thread.</summary>
        Private Sub Alert_RecieveData(sender As Object, e As EventArgs) Handles Alert.RecieveData
            CustomClass.MyLabelReminder.BeginInvoke(Sub() CustomClass.MyLabelReminder.Text = CType(sender, CustomClass.SocketResult).amt)
        End Sub

        ''' <summary>
        ''' Opens a screen once, as an MDI child listed under OW. A user without VIEW on it gets the
        ''' permission message and Nothing.
        ''' </summary>
        Public Function OpenScreen(Name As String) As Form
            If CustomClass.CustomModule.MyPermission(CustomClass.CustomModule.FrmRep.FRM, CustomClass.CustomModule.Permission.VIEW, Name) Then Return Nothing
            Dim frm As Form = CustomClass.CustomModule.GetChild(Name, Name)
            If IsNothing(frm) Then
                frm = Activator.CreateInstance(GetType(CustomClass.GL_JE).Assembly.GetType("CustomClass." & Name))
                frm.MdiParent = Me
                frm.Show()
                AddToOpenWindows(frm.Name, "", "")
            End If
            frm.BringToFront()
            frm.Activate()
            Return frm
        End Function

        ''' <summary>
        ''' Lists the newest MDI child with this name and tag (an empty tag matches any) under OW;
        ''' closing it removes the item.
        ''' </summary>
        Public Sub AddToOpenWindows(Name As String, Text As String, Tag As String)
            Dim frm As Form = MdiChildren.Where(Function(x) x.Name = Name And (Tag = "" OrElse x.Tag & "" = Tag)).LastOrDefault
            If IsNothing(frm) Then Exit Sub
            Dim key As String = Name & "#" & frm.GetHashCode
            Tree.AddItem("OW", Name, If(Text = "", frm.Text, Text), "", "", "", "", False, key)
            AddHandler frm.FormClosed, Sub() Tree.RemoveItem(Name, key)
        End Sub

        Private Sub Tree_Item_Clicked(sender As Object, e As EventArgs) Handles Tree.Item_Clicked
            Dim item As CustomClass.ctrTreeItem = sender
            If item.IsForm Then
                OpenScreen(item.Tag)
            ElseIf Not IsNothing(item.ParentItem) AndAlso item.ParentItem.Name = "OW" Then
                Dim frm As Form = MdiChildren.Where(Function(x) x.Name & "#" & x.GetHashCode = item.Tag).FirstOrDefault
                If Not IsNothing(frm) Then frm.BringToFront() : frm.Activate()
            End If
        End Sub
    End Class
End Namespace
