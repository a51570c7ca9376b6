' A user control that builds a menu from two tables: each row of the first becomes a MyLabel in
' its own TBL row, and each item gets three FlowLayoutPanels (Setting, Maintain, Transactions)
' filled with MyHome tiles from the matching rows of the second. Clicks on items and tiles are
' passed on as CLICK_ITEM and CLICK_ITEM_HOME. Every tile of an item shares that item's context
' menu, which checks ame_sys_menu_fev to offer either add or remove. Tiles made while the item
' named "FEV" is selected can be dragged to reorder within their panel, which rewrites that
' panel's rows through Da and Ds, so LOAD_ITEM must run before any drop.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports MySql.Data.MySqlClient

Public Class MyTree
    Inherits System.Windows.Forms.UserControl

    Public ITEM As List(Of MyLabel)
    Public Event CLICK_ITEM(sender As MyLabel, e As EventArgs)
    Public Event CLICK_ITEM_HOME(sender As Object, e As EventArgs)
    ''' <summary>
    ''' The three panel lists stay index-aligned with the rows of DT, so FP_ST(i), FP_MT(i) and
    ''' FP_TRA(i) all belong to the i-th item.
    ''' </summary>
    Public FP_MT As List(Of FlowLayoutPanel)
    Public FP_ST As List(Of FlowLayoutPanel)
    Public FP_TRA As List(Of FlowLayoutPanel)

    Private _IMG_SIZE As Size
    Private IMGPath As String

    ''' <summary>
    ''' Setting this, IMG_LOCATION or TEXT_LOCATION repaints the control at once; the colour and
    ''' height properties below do not.
    ''' </summary>
    Property IMG_SIZE As Size
        Get
            Return _IMG_SIZE
        End Get
        Set(ByVal value As Size)
            _IMG_SIZE = value
            Refresh()
        End Set
    End Property
    Private _IMG_LOCATION As Point
    Property IMG_LOCATION As Point
        Get
            Return _IMG_LOCATION
        End Get
        Set(ByVal value As Point)
            _IMG_LOCATION = value
            Refresh()
        End Set
    End Property
    Private _TEXT_LOCATION As Point
    Property TEXT_LOCATION As Point
        Get
            Return _TEXT_LOCATION
        End Get
        Set(ByVal value As Point)
            _TEXT_LOCATION = value
            Refresh()
        End Set
    End Property
    Private _ForeColor_Seleted As Color
    Property ForeColor_Seleted As Color
        Get
            Return _ForeColor_Seleted
        End Get
        Set(ByVal value As Color)
            _ForeColor_Seleted = value
        End Set
    End Property
    Private _Selected_BackColor As Color
    Property Selected_BackColor As Color
        Get
            Return _Selected_BackColor
        End Get
        Set(ByVal value As Color)
            _Selected_BackColor = value
        End Set
    End Property
    Private _ITEM_HEIGHT As Integer
    ''' <summary>
    ''' Read only when LOAD_ITEM adds each TBL row as an absolute height, so a later change does not
    ''' resize rows already built.
    ''' </summary>
    Property ITEM_HEIGHT As Integer
        Get
            Return _ITEM_HEIGHT
        End Get
        Set(ByVal value As Integer)
            _ITEM_HEIGHT = value
        End Set
    End Property

    Public Sub LOAD_ITEM(DT As DataTable, DT_HOME As DataTable)
        FP_MT = New List(Of FlowLayoutPanel)
        FP_ST = New List(Of FlowLayoutPanel)
        FP_TRA = New List(Of FlowLayoutPanel)
        ' Rows and controls are cleared so a reload does not stack on the previous menu.
        TBL.Controls.Clear()
        TBL.RowStyles.Clear()

        TBL.RowCount = 1
        For Each dr As DataRow In DT.Rows
            Dim FP_S, FP_M, FP_T As FlowLayoutPanel

            ' A new menu is built per item, and LBL_PROPERTY attaches whichever CMTS is current,
            ' so each item's tiles share one menu.
            CMTS = New ContextMenuStrip
            CMTS.Items.Add("Add To Favorite")
            CMTS.Items.Add("Remove From Favorite")
            AddHandler CMTS.Opening, AddressOf CMTS_OPENING
            AddHandler CMTS.Items(0).Click, AddressOf CLICK_ADD_FEV
            AddHandler CMTS.Items(1).Click, AddressOf CLICK_REMOVE_FEV

            Dim b As New MyLabel With {.Name = dr!Name, .Text = dr!Text}

            ' Item "OW" looks for IMGPath & "SELECT\OW.PNG" for IMG2, "UNSELECT\OW.PNG" for IMG1
            ' and "OW.PNG" for Image; a missing file leaves that image Nothing.
            If FileExists(IMGPath & "SELECT\" & b.Name & ".PNG") Then
                b.IMG2 = Bitmap.FromFile(IMGPath & "SELECT\" & b.Name & ".PNG")
            Else
                b.IMG2 = Nothing
            End If
            If FileExists(IMGPath & "UNSELECT\" & b.Name & ".PNG") Then
                b.IMG1 = Bitmap.FromFile(IMGPath & "UNSELECT\" & b.Name & ".PNG")
            Else
                b.IMG1 = Nothing
            End If

            AddHandler b.Click, AddressOf ITEM_CLICK

            Dim img As Bitmap = Nothing
            If FileExists(IMGPath & b.Name & ".PNG") Then
                img = Bitmap.FromFile(IMGPath & b.Name & ".PNG")
            End If
            b.Image = img
            b.Cursor = Cursors.Hand
            ' RowCount starts at 1 and each item goes into row RowCount-1 before it grows, so
            ' three items fill rows 0, 1 and 2 and leave RowCount at 4.
            TBL.RowStyles.Add(New RowStyle(SizeType.Absolute, _ITEM_HEIGHT))
            TBL.Controls.Add(b, 0, TBL.RowCount - 1)
            TBL.RowCount += 1
            ' LOAD_ITEM does not reset these, so a reload without such a row keeps the earlier
            ' label referenced.
            If b.Name = "OW" Then
                ITEM_OW = b
            ElseIf b.Name = "REM" Then
                ITEM_REM = b
            End If

            FP_S = FP_PROPERTY()
            FP_S.Name = b.Name
            FP_S.Tag = "Setting"

            FP_M = FP_PROPERTY()
            FP_M.Name = b.Name
            FP_M.Tag = "Maintain"
            ' These margins replace the (20, 0, 0, 0) set in FP_PROPERTY; only the Transactions
            ' panel gets a bottom margin.
            FP_M.Margin = New Padding(20, 0, 20, 0)

            FP_T = FP_PROPERTY()
            FP_T.Name = b.Name
            FP_T.Tag = "Transactions"
            FP_T.Margin = New Padding(20, 0, 20, 20)

            ' Only DT_HOME rows whose Name equals this item's are used, and a Status other than
            ' the three panel tags adds no tile.
            DT_HOME.Rows.Cast(Of DataRow).Where(Function(r) r!Name = b.Name).ToList.ForEach(
                Sub(r)
                    Dim lb As MyHome = LBL_PROPERTY()
                    lb.Name = r!FrmSysName
                    lb.Text = r!FrmName
                    lb.Tag = r!FrmTag
                    If FileExists(IMGPath & "SELECT\" & lb.Tag & ".PNG") Then
                        lb.IMG2 = Bitmap.FromFile(IMGPath & "SELECT\" & lb.Tag & ".PNG")
                    Else
                        lb.IMG2 = Nothing
                    End If

                    If FileExists(IMGPath & "UNSELECT\" & lb.Tag & ".PNG") Then
                        lb.IMG1 = Bitmap.FromFile(IMGPath & "UNSELECT\" & lb.Tag & ".PNG")
                    Else
                        lb.IMG1 = Nothing
                    End If
                    lb.Image = lb.IMG1

                    If r!Status = "Setting" Then
                        FP_S.Controls.Add(lb)
                    ElseIf r!Status = "Maintain" Then
                        FP_M.Controls.Add(lb)
                    ElseIf r!Status = "Transactions" Then
                        FP_T.Controls.Add(lb)
                    End If
                End Sub)

            FP_ST.Add(FP_S)
            FP_MT.Add(FP_M)
            FP_TRA.Add(FP_T)
        Next

        ' Da is assigned only here, and the drop handler relies on Da(0) and Ds.Tables(0).
        Da = MySqlDataAdapter(New String() {"ame_sys_menu_fev"}, "SYS_FEV", New String() {}, Ds)
    End Sub

    Public Function LBL_PROPERTY() As MyHome
        Dim L As New MyHome
        L.ContextMenuStrip = CMTS
        AddHandler L.Click, AddressOf LBL_CLICK

        ' Drag handlers are added only when the selected TBL item is named "FEV"; with no
        ' selection or another item, the tile is returned without them.
        Dim LBL As MyLabel = TBL.Controls.Cast(Of MyLabel).Where(Function(r) r.IsSelected = True).FirstOrDefault
        If IsNothing(LBL) Then Return L
        If LBL.Name <> "FEV" Then Return L

        AddHandler L.MouseMove, AddressOf LBL_MOUSE_MOVE
        AddHandler L.DragOver, AddressOf LBL_DRAG_OVER
        AddHandler L.DragDrop, AddressOf LBL_DRAG_DROP

        Return L
    End Function

    Private Function FP_PROPERTY() As FlowLayoutPanel
        Dim FP As New FlowLayoutPanel
        FP.Dock = DockStyle.Fill
        FP.Margin = New Padding(20, 0, 0, 0)
        FP.Padding = New Padding(10, 10, 10, 10)
        FP.AutoScroll = True
        FP.FlowDirection = FlowDirection.LeftToRight
        FP.BackColor = Color.White
        FP.BorderStyle = BorderStyle.FixedSingle
        Return FP
    End Function

    Private Sub ITEM_CLICK(sender As MyLabel, e As EventArgs)
        RaiseEvent CLICK_ITEM(sender, e)
    End Sub
    Private Sub LBL_CLICK(sender As Object, e As EventArgs)
        RaiseEvent CLICK_ITEM_HOME(sender, e)
    End Sub

    Private Sub CLICK_ADD_FEV(sender As Object, e As EventArgs)
        ' The clicked menu item's Owner is the shared menu, and its SourceControl is the tile that
        ' opened it, which supplies the Name and Tag.
        Dim NO As ToolStripMenuItem = sender
        Dim CMT As ContextMenuStrip = NO.Owner

        Dim Ct As Control = CMT.SourceControl
        ExecuteProcedue("AME_PRO_SYS_ADD_FEV", "P1", Ct.Name, "P2", Ct.Tag, "P3", UID)
    End Sub
    Private Sub CLICK_REMOVE_FEV(sender As Object, e As EventArgs)
        Dim NO As ToolStripMenuItem = sender
        Dim CMT As ContextMenuStrip = NO.Owner

        Dim Ct As Control = CMT.SourceControl
        ' The row is deleted by name, tag and user, but the tile leaves its panel only while "FEV"
        ' is selected, so other views keep showing it.
        DeleteTable("ame_sys_menu_fev", "var_name", "=", Ct.Name, "AND", "var_tag", "=", Ct.Tag, "AND", "var_uid", "=", UID)

        Dim LBL As MyLabel = TBL.Controls.Cast(Of MyLabel).Where(Function(r) r.IsSelected = True).FirstOrDefault
        If IsNothing(LBL) Then Exit Sub
        If LBL.Name = "FEV" Then Ct.Parent.Controls.Remove(Ct)
    End Sub
    Private Sub CMTS_OPENING(sender As Object, e As CancelEventArgs)
        Dim cms As ContextMenuStrip = sender
        Dim Ct As Control = cms.SourceControl

        ' Exactly one of the two entries is shown: Remove when a row for this tile and user
        ' already exists, otherwise Add.
        Dim dt As DataTable = GetTable("ame_sys_menu_fev T1", "T1.var_name", Nothing, New Object() {"T1.var_name", "=", Ct.Name, "AND", "T1.var_tag", "=", Ct.Tag, "AND", "var_uid", "=", UID}, Nothing, Nothing)
        If dt.Rows.Count > 0 Then
            cms.Items(0).Visible = False
            cms.Items(1).Visible = True
        Else
            cms.Items(0).Visible = True
            cms.Items(1).Visible = False
        End If
    End Sub

    Public CMTS As ContextMenuStrip


#Region "DRAG DROP FAVORITE"
    Private Sub LBL_DRAG_DROP(sender As Object, e As DragEventArgs)
        Dim DragLBL As MyHome = e.Data.GetData(GetType(MyHome))
        Dim DropLBL As MyHome = sender


        ' Reordering is allowed only between two different tiles in the same panel, matching the
        ' test in LBL_DRAG_OVER.
        If Not DragLBL Is DropLBL And DragLBL.Parent Is DropLBL.Parent Then
            Dim FP As FlowLayoutPanel = DragLBL.Parent
            ' The dragged tile takes the drop tile's index: with A, B, C, dropping C on A gives C,
            ' A, B.
            FP.Controls.SetChildIndex(DragLBL, FP.Controls.IndexOf(DropLBL))

            Ds.Tables(0).Rows.Clear()
            ' Each tile becomes a row of name, user, text, 1-based position, tag and panel tag, so
            ' C, A, B are stored as 1, 2, 3; the column order must match Ds.Tables(0).
            FP.Controls.Cast(Of MyHome).ToList.ForEach(Sub(LBE) Ds.Tables(0).Rows.Add(LBE.Name, UID, LBE.Text, FP.Controls.IndexOf(LBE) + 1, LBE.Tag, FP.Tag))
            ' The user's old rows for this panel are deleted first, so the Update below writes the
            ' full new order rather than adding to it.
            DeleteTable("ame_sys_menu_fev", "var_uid", "=", UID, "AND", "var_status", "=", FP.Tag)
            ' The command builder supplies the insert command that Da(0).Update needs, so it must
            ' exist before that call.
            Dim SQLBUilder = New MySqlCommandBuilder(Da(0))
            Da(0).Update(Ds.Tables(0))


        End If
    End Sub

    Private Sub LBL_MOUSE_MOVE(sender As Object, e As MouseEventArgs)
        ' The mask test still starts a drag when other buttons are held along with the left one.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            ' The tile itself is the drag data, which LBL_DRAG_OVER and LBL_DRAG_DROP read back as
            ' a MyHome.
            sender.DoDragDrop(sender, DragDropEffects.Copy)
        End If
    End Sub

    Private Sub LBL_DRAG_OVER(sender As Object, e As DragEventArgs)
        Dim DragLBL As MyHome = e.Data.GetData(GetType(MyHome))
        Dim DropLBL As MyHome = sender

        ' Data that is not a tile, such as a file, is refused.
        If Not IsNothing(DragLBL) AndAlso (Not DragLBL Is DropLBL And DragLBL.Parent Is DropLBL.Parent) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
#End Region

    Private Da As MySqlDataAdapter()
    Private Ds As DataSet
    Public ITEM_OW As MyLabel
    Public ITEM_REM As MyLabel
End Class
