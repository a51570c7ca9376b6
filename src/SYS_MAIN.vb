Namespace Global.SYSMAIN
    ''' <summary>
    ''' The main MDI window: a sidebar (ctrCustomTree) lists the screens of this library and, under
    ''' "OW", the open windows. IP and Port name the alert server; an empty IP means none.
    ''' </summary>
    Public Class SYS_MAIN
        Inherits Form

        Public WithEvents Tree As New CustomClass.ctrCustomTree With {.Dock = DockStyle.Left, .Width = 240}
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
            Tree.ItemHeight = 36
            Tree.SubMenuSpace = 16
            Tree.TextFont = New Font("Arial", 10)
            Controls.Add(Tree)
            Tree.AddItem("", "OW", "Open Windows", "", "", "", "", False, "")
            For i As Integer = Screens.GetLength(0) - 1 To 0 Step -1
                If Not IsNothing(ScreenType(Screens(i, 0))) Then Tree.AddItem("", Screens(i, 0), Screens(i, 1), "", "", "", "", True, Screens(i, 0))
            Next
        End Sub

        Private Function ScreenType(Name As String) As Type
            Return GetType(CustomClass.ctrCustomTree).Assembly.GetType("CustomClass." & Name)
        End Function

        ''' <summary>Opens a screen once, as an MDI child listed under OW.</summary>
        Public Function OpenScreen(Name As String) As Form
            Dim frm As Form = CustomClass.CustomModule.GetChild(Name, "")
            If IsNothing(frm) Then
                frm = Activator.CreateInstance(ScreenType(Name))
                frm.MdiParent = Me
                frm.Show()
                AddToOpenWindows(frm.Name, "", "")
            End If
            frm.BringToFront()
            frm.Activate()
            Return frm
        End Function

        ''' <summary>
        ''' Lists the newest MDI child with this name and tag under OW; closing it removes the item.
        ''' </summary>
        Public Sub AddToOpenWindows(Name As String, Text As String, Tag As String)
            Dim frm As Form = MdiChildren.Where(Function(x) x.Name = Name And x.Tag & "" = Tag).LastOrDefault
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
