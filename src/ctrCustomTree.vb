''' <summary>
''' Builds a collapsible tree out of ctrTreeItem rows, each paired with a hidden Panel named "pn"
''' plus the item's name. Child items and their own panels go inside that panel, so nesting is the
''' chain of panels, and clicking an item shows or hides its panel.
''' </summary>
Public Class ctrCustomTree
    ''' <summary>
    ''' Every sub-panel AddItem creates. Lookups go by the name "pn" &amp; ItemName, both when
    ''' adding children and when toggling on click.
    ''' </summary>
    Public PNList As New List(Of Panel)
    ''' <summary>
    ''' Scratch list rebuilt by FindParent on each ItemClick. It holds the ancestor panels of the
    ''' clicked item's panel so they are not collapsed.
    ''' </summary>
    Public PN_Parent As New List(Of Panel)
    ''' <summary>
    ''' Every item in creation order. GetItem takes the first match and RemoveItem the last, so
    ''' duplicate names resolve differently in each.
    ''' </summary>
    Public ItemList As New List(Of ctrTreeItem)
    Public Event Item_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Click_IconRight(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CheckedChanged(ByVal sender As ctrTreeItem, ByVal e As System.EventArgs)
#Region "ADD REMOVE ITEMS"
    ''' <summary>
    ''' Copies the control's current style fields onto the new item, so later property changes reach
    ''' only items added afterwards. Each icon path that is not an existing file falls back to the
    ''' control-level bitmap, which may be Nothing. An empty MainItemName places the item at top
    ''' level; otherwise the parent's panel must already exist.
    ''' </summary>
    Public Shadows Sub AddItem(MainItemName As String, ItemName As String, ItemText As String, IconName_LEFT As String, IconName_LEFT_ACTIVE As String, IconName_Right As String, IconName_RIGHT_ACTIVE As String, IsForm As Boolean, FrmTag As String)
        Dim ItemParent = MainItemName
        Dim newItem As New ctrTreeItem
        ' Only an item named "REM" keeps L_NUM visible.
        If ItemName <> "REM" Then
            newItem.L_NUM.Visible = False
        End If
        newItem.Name = ItemName
        newItem.IsForm = IsForm
        newItem.Tag = FrmTag
        If IO.File.Exists(IconName_LEFT_ACTIVE) Then
            newItem.IconLeft_Active = Bitmap.FromFile(IconName_LEFT_ACTIVE)
        Else
            newItem.IconLeft_Active = _IconLeft_Active
        End If
        If IO.File.Exists(IconName_LEFT) Then
            newItem.IconLeft = Bitmap.FromFile(IconName_LEFT)
        Else
            newItem.IconLeft = _IconLeft
        End If
        If IO.File.Exists(IconName_RIGHT_ACTIVE) Then
            newItem.IconRight_Active = Bitmap.FromFile(IconName_RIGHT_ACTIVE)
        Else
            newItem.IconRight_Active = _IconRight_Active
        End If
        If IO.File.Exists(IconName_Right) Then
            newItem.IconRight = Bitmap.FromFile(IconName_Right)
        Else
            newItem.IconRight = _IconRight
        End If
        newItem.TextSpace = _TextSpace
        newItem.IconLeftZoom = _IconLeftZoom
        newItem.IconRightZoom = _IconRightZoom
        newItem.TextMiddle = ItemText
        newItem.Height = _ItemHeight
        newItem.TextFont = _TextFont
        newItem.Textcolor = _Textcolor
        newItem.Normalcolor = _Normalcolor
        newItem.OnHovercolor = _OnHovercolor
        newItem.OnHoverTextColor = _OnHoverTextColor
        newItem.Activecolor = _Activecolor
        newItem.Dock = DockStyle.Top
        newItem.ShowCheckBox = _ShowCheckBox
        If _ShowCheckBox Then
            ' On a fresh item the RemoveHandler finds nothing, so the pair leaves exactly one
            ' subscription.
            RemoveHandler newItem.CheckedChanged, AddressOf Item_CheckedChanged
            AddHandler newItem.CheckedChanged, AddressOf Item_CheckedChanged
        End If
        newItem.SendToBack()
        ItemList.Add(newItem)
        'subPanel
        Dim pn As New Panel
        pn.Name = "pn" & ItemName
        pn.AutoSize = True
        pn.Dock = DockStyle.Top
        pn.Margin = New Padding(0, 0, 0, 0)
        ' Left padding indents children; each level's panel sits inside its parent's panel. With
        ' SubMenuSpace 20, a top-level item is at 0 px, a child at 20 px and a grandchild at 40
        ' px.
        pn.Padding = New Padding(SubMenuSpace, 0, 0, 0)
        ' Starts collapsed; ItemClick flips Visible.
        pn.Visible = False
        PNList.Add(pn)
        If ItemParent = "" Then
            Controls.Add(pn)
            Controls.Add(newItem)
        Else
            ' Names are matched in PNList, so if two items share a name, the first-created panel
            ' receives the children. If none matches, the item and panel stay registered in the
            ' lists but are never placed on any control.
            Dim parentPanel As Panel = (From p As Panel In PNList
                                        Where p.Name = "pn" & ItemParent
                                        Select p).FirstOrDefault
            If Not IsNothing(parentPanel) Then
                parentPanel.Controls.Add(pn)
                parentPanel.Controls.Add(newItem)
            End If
            ' ParentItem is set by name whether or not the panel was found, and stays Nothing when
            ' no item has that name.
            Dim parentitem As ctrTreeItem = (From p As ctrTreeItem In ItemList
                                             Where p.Name = ItemParent
                                             Select p).FirstOrDefault
            newItem.ParentItem = parentitem
        End If
        ' For an item named "OW", a right-icon click takes the toggle path in ItemClick instead of
        ' IconRightClick.
        If newItem.Name = "OW" Then
            RemoveHandler newItem.Click_IconRight, AddressOf ItemClick
            AddHandler newItem.Click_IconRight, AddressOf ItemClick
        Else
            RemoveHandler newItem.Click_IconRight, AddressOf IconRightClick
            AddHandler newItem.Click_IconRight, AddressOf IconRightClick
        End If
        RemoveHandler newItem.Click_IconLeft, AddressOf ItemClick
        RemoveHandler newItem.Click_Middle, AddressOf ItemClick
        AddHandler newItem.Click_IconLeft, AddressOf ItemClick
        AddHandler newItem.Click_Middle, AddressOf ItemClick
    End Sub
    ''' <summary>
    ''' Only top-level items or direct children of an item named "OW" can match; among those, the
    ''' last added is taken. An empty ItemTag ignores the tag. The item's sub-panel in the same
    ''' container is removed from PNList and disposed too.
    ''' </summary>
    Public Shadows Sub RemoveItem(ItemName As String, Optional ItemTag As String = "")
        Dim ritem As ctrTreeItem = ItemList.Where(Function(p) p.Name = ItemName And (ItemTag = "" OrElse p.Tag = ItemTag) And (IsNothing(p.ParentItem) OrElse p.ParentItem.Name = "OW")).LastOrDefault
        If Not IsNothing(ritem) Then
            ItemList.Remove(ritem)
            ' Parent is read before the item is detached and disposed, because it is needed
            ' afterwards to find the sibling panel.
            Dim itemparent As Control = ritem.Parent
            ' An item that was never placed has no container; it is already out of ItemList, so
            ' nothing more is done.
            If IsNothing(itemparent) Then
                Return
            End If
            itemparent.Controls.Remove(ritem)
            ritem.Dispose()
            ' The query is lazy; ToList fixes the results before the loop removes controls from
            ' the same collection it reads.
            Dim pParent = From p As Control In itemparent.Controls.Cast(Of Control)
                          Where p.Name = "pn" & ritem.Name
                          Select p
            pParent.ToList.ForEach(Sub(r As Control)
                                       itemparent.Controls.Remove(r)
                                       PNList.Remove(r)
                                       r.Dispose()
                                   End Sub)
        End If
    End Sub
    ''' <summary>
    ''' Searches items at any depth and returns the first created match, or Nothing. An empty
    ''' ItemTag matches any tag.
    ''' </summary>
    Public Function GetItem(ItemName As String, Optional ItemTag As String = "") As ctrTreeItem
        Dim ritem As ctrTreeItem = ItemList.Where(Function(p) p.Name = ItemName And (ItemTag = "" OrElse p.Tag = ItemTag)).FirstOrDefault
        Return ritem
    End Function
    ''' <summary>
    ''' Empties the panel named "pnFEV". Its direct child panels and items leave PNList and ItemList
    ''' before the controls are cleared. The pnFEV panel itself and its owning item remain, so new
    ''' children can be added under that item again.
    ''' </summary>
    Public Sub RemoveFev()
        Dim fevp As Panel = PNList.Where(Function(p) p.Name = "pnFEV").FirstOrDefault
        If Not IsNothing(fevp) Then
            Dim fevPnChild = PNList.Where(Function(p) p.Parent Is fevp).ToList
            fevPnChild.ForEach(Sub(r) PNList.Remove(r))
            Dim fevitemchild = ItemList.Where(Function(p) p.Parent Is fevp).ToList
            fevitemchild.ForEach(Sub(r) ItemList.Remove(r))
            fevp.Controls.Clear()
        End If
    End Sub
#End Region
#Region "BUTTON CUSTOMS"
    ''' <summary>
    ''' Clears the Active flag on the first active item. That item's right icon, and its parent's,
    ''' revert unless the clicked item is that item or its child. No panel is toggled here; the
    ''' event is then forwarded to the host.
    ''' </summary>
    Private Sub IconRightClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim itemActive As ctrTreeItem = ItemList.Where(Function(r) r.Active).FirstOrDefault
        Dim itemSend = DirectCast(sender, ctrTreeItem)
        If Not IsNothing(itemActive) Then
            itemActive.Active = False
            If itemSend.ParentItem IsNot itemActive And itemSend IsNot itemActive Then
                itemActive.pbRight.Image = itemActive.IconRight
                If Not IsNothing(itemActive.ParentItem) Then
                    itemActive.ParentItem.pbRight.Image = itemActive.ParentItem.IconRight
                End If
            End If
        End If
        RaiseEvent Click_IconRight(sender, e)
    End Sub
    ''' <summary>
    ''' Toggles the clicked item's panel and collapses all other panels except its ancestors. The
    ''' item's right icon shows the expanded or collapsed state. Active is then reset the same way
    ''' as in IconRightClick.
    ''' </summary>
    Private Sub ItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim itemActive As ctrTreeItem = ItemList.Where(Function(r) r.Active).FirstOrDefault 'OW item dang active
        Dim itemSend = DirectCast(sender, ctrTreeItem)
        ' Requiring the same Parent container keeps a same-named item elsewhere in the tree from
        ' toggling the wrong panel.
        Dim PnSend As Panel = (From p As Panel In PNList
                               Where p.Name = "pn" & itemSend.Name And (p.Parent Is itemSend.Parent)
                               Select p).FirstOrDefault
        ' PN_Parent is shared between calls, so it is cleared before FindParent refills it.
        PN_Parent.Clear()
        FindParent(PnSend)
        ' Example: clicking C, whose panel pnC lies inside pnB inside pnA, gives PN_Parent = {pnB,
        ' pnA}. pnC flips while pnA and pnB stay as they are, and every other panel is hidden.
        Dim PnAnother = From p As Panel In PNList
                        Where p IsNot PnSend And Not PN_Parent.Contains(p)
                        Select p
        PnAnother.ToList.ForEach(Sub(r As Panel) r.Visible = False)
        If Not IsNothing(PnSend) Then
            ' A second click on the same item collapses what the first opened.
            PnSend.Visible = Not PnSend.Visible
            If PnSend.Visible Then
                itemSend.pbRight.Image = itemSend.IconRight_Active
            Else
                itemSend.pbRight.Image = itemSend.IconRight
            End If
        End If
        If Not IsNothing(itemActive) Then
            itemActive.Active = False
            If itemSend.ParentItem IsNot itemActive And itemSend IsNot itemActive Then
                itemActive.pbRight.Image = itemActive.IconRight
                If Not IsNothing(itemActive.ParentItem) Then
                    itemActive.ParentItem.pbRight.Image = itemActive.ParentItem.IconRight
                End If
            End If
        End If
        RaiseEvent Item_Clicked(sender, e)
    End Sub

    ''' <summary>
    ''' Walks up the Parent chain, adding each container that is a Panel. It stops at the first
    ''' container that is not a Panel, or at Nothing, so the list length equals the nesting depth.
    ''' </summary>
    Private Sub FindParent(p As Panel)
        If p.Parent Is Nothing Then
            Return
        End If
        If TypeOf (p.Parent) Is Panel Then
            PN_Parent.Add(p.Parent)
            FindParent(p.Parent)
        End If
    End Sub
    ''' <summary>
    ''' Subscribed only when ShowCheckBox was true at AddItem time; it re-raises the item's event
    ''' with the item as sender.
    ''' </summary>
    Private Sub Item_CheckedChanged(sender As ctrTreeItem, e As EventArgs)
        RaiseEvent CheckedChanged(sender, e)
    End Sub
#End Region

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Double buffering reduces flicker while many docked panels show and hide.
        DoubleBuffered = True
        ' Add any initialization after the InitializeComponent() call.
    End Sub
#Region "PROPERTY SETTER"
    ''' <summary>
    ''' Style fields like this one are read only in AddItem; their setters leave existing items
    ''' unchanged.
    ''' </summary>
    Private _Textcolor As Color = Color.Black
    Public Property Textcolor As Color
        Get
            Return _Textcolor
        End Get
        Set(ByVal value As Color)
            _Textcolor = value
        End Set
    End Property
    Private _Normalcolor As Color = Color.Transparent
    Public Property Normalcolor As Color
        Get
            Return _Normalcolor
        End Get
        Set(ByVal value As Color)
            _Normalcolor = value
        End Set
    End Property
    Private _OnHovercolor As Color = Color.FromArgb(0, 164, 207)
    Public Property OnHovercolor As Color
        Get
            Return _OnHovercolor
        End Get
        Set(ByVal value As Color)
            _OnHovercolor = value
        End Set
    End Property
    Private _OnHoverTextColor As Color = Color.Black
    Public Property OnHoverTextColor As Color
        Get
            Return _OnHoverTextColor
        End Get
        Set(ByVal value As Color)
            _OnHoverTextColor = value
        End Set
    End Property
    Private _Activecolor As Color = Color.White
    Public Property Activecolor As Color
        Get
            Return _Activecolor
        End Get
        Set(ByVal value As Color)
            _Activecolor = value
        End Set
    End Property
    ''' <summary>
    ''' Applied as left padding on each new sub-panel, so indentation accumulates per nesting level.
    ''' </summary>
    Private _SubMenuSpace As Integer = 20
    Public Property SubMenuSpace As Integer
        Get
            Return _SubMenuSpace
        End Get
        Set(ByVal value As Integer)
            _SubMenuSpace = value
        End Set
    End Property
    Private _ItemHeight As Integer = 30
    Public Property ItemHeight As Integer
        Get
            Return _ItemHeight
        End Get
        Set(ByVal value As Integer)
            _ItemHeight = value
        End Set
    End Property
    Private _TextFont As New Font("Segoe UI", 10)
    Public Property TextFont As Font
        Get
            Return _TextFont
        End Get
        Set(ByVal value As Font)
            _TextFont = value
        End Set
    End Property
    ''' <summary>
    ''' Default icons used when AddItem gets a path that is not an existing file. Left as Nothing,
    ''' such items have no icon.
    ''' </summary>
    Private _IconLeft As Bitmap = Nothing
    Public Property IconLeft As Bitmap
        Get
            Return _IconLeft
        End Get
        Set(ByVal value As Bitmap)
            _IconLeft = value
        End Set
    End Property
    Private _IconLeft_Active As Bitmap = Nothing
    Public Property IconLeft_Active As Bitmap
        Get
            Return _IconLeft_Active
        End Get
        Set(ByVal value As Bitmap)
            _IconLeft_Active = value
        End Set
    End Property
    Private _IconRight As Bitmap = Nothing
    Public Property IconRight As Bitmap
        Get
            Return _IconRight
        End Get
        Set(ByVal value As Bitmap)
            _IconRight = value
        End Set
    End Property
    Private _IconRight_Active As Bitmap = Nothing
    Public Property IconRight_Active As Bitmap
        Get
            Return _IconRight_Active
        End Get
        Set(ByVal value As Bitmap)
            _IconRight_Active = value
        End Set
    End Property
    Private _IconLeftZoom As Integer = 5
    Public Property IconLeftZoom As Integer
        Get
            Return _IconLeftZoom
        End Get
        Set(ByVal value As Integer)
            _IconLeftZoom = value
        End Set
    End Property
    Private _IconRightZoom As Integer = 5
    Public Property IconRightZoom As Integer
        Get
            Return _IconRightZoom
        End Get
        Set(ByVal value As Integer)
            _IconRightZoom = value
        End Set
    End Property
    ''' <summary>
    ''' Read in AddItem to decide the CheckedChanged subscription. Items added while this is False
    ''' never raise this control's CheckedChanged, even if it is set to True later.
    ''' </summary>
    Private _ShowCheckBox As Boolean = True
    Public Property ShowCheckBox As Boolean
        Get
            Return _ShowCheckBox
        End Get
        Set(ByVal value As Boolean)
            _ShowCheckBox = value
        End Set
    End Property
    Private _TextSpace As Integer = 0
    Public Property TextSpace As Integer
        Get
            Return _TextSpace
        End Get
        Set(ByVal value As Integer)
            _TextSpace = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the style properties, the setter updates existing items immediately. The right icon
    ''' area is shown only when value is True and the item has an IconRight; with value True and
    ''' IconRight Nothing it stays hidden. Items added later are not touched by this setting.
    ''' </summary>
    Private _VisibleIconRight As Boolean
    Public Property VisibleIconRight As Boolean
        Get
            Return _VisibleIconRight
        End Get
        Set(ByVal value As Boolean)
            _VisibleIconRight = value
            For Each item As ctrTreeItem In ItemList
                item.plRight.Visible = value And Not IsNothing(item.IconRight)
            Next
        End Set
    End Property
    Private _VisibleIconLeft As Boolean
    ''' <summary>
    ''' Same rule as VisibleIconRight, applied to the left icon area and IconLeft.
    ''' </summary>
    Public Property VisibleIconLeft As Boolean
        Get
            Return _VisibleIconLeft
        End Get
        Set(ByVal value As Boolean)
            _VisibleIconLeft = value
            For Each item As ctrTreeItem In ItemList
                item.plLeft.Visible = value And Not IsNothing(item.IconLeft)
            Next
        End Set
    End Property
#End Region
End Class
