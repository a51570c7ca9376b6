''' <summary>
''' A clickable row control with an optional left icon, a middle label, an optional right icon and a
''' checkbox. The property setters push their values straight onto the child controls. Hover
''' handlers swap in hover colours and "active" icons, and leave handlers restore normal or active
''' colours depending on Active. Clicks on the icons or the label raise one of three click events
''' and then mark the row Active. Changes to the checkbox are re-raised as CheckedChanged with the
''' row as sender.
''' </summary>
Public Class ctrTreeItem
    Inherits System.Windows.Forms.UserControl

    Public Event Click_IconLeft(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Click_IconRight(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Click_Middle(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CheckedChanged(ByVal sender As ctrTreeItem, ByVal e As System.EventArgs)


    Public Home As ctrHome = Nothing


    ''' <summary>
    ''' Forces both side panels to stay square. Setting Width to the current Height fires Resize
    ''' again, but the height is unchanged, so the second pass changes nothing and the loop stops.
    ''' </summary>
    Private Sub plLeft_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles plLeft.Resize, plRight.Resize
        With CType(sender, Panel)
            .Width = .Height
        End With
    End Sub

    Private _IconLeftZoom As Integer = 0
    Public Property IconLeftZoom() As Integer
        Get
            Return _IconLeftZoom
        End Get
        Set(ByVal value As Integer)
            _IconLeftZoom = value
            ' The Integer is multiplied by a Double and then converted back with banker's
            ' rounding. For example, 5 gives left 2 (from 2.5), top and bottom 5, and right 8
            ' (from 7.5). The extra padding on the right pushes the icon away from the label.
            plLeft.Padding = New Padding(value * 0.5, value, value * 1.5, value)
        End Set
    End Property

    Private _IconRightZoom As Integer = 0
    Public Property IconRightZoom() As Integer
        Get
            Return _IconRightZoom
        End Get
        Set(ByVal value As Integer)
            _IconRightZoom = value
            ' Mirrors the left-icon padding, putting the wider gap on the side next to the label.
            plRight.Padding = New Padding(value * 1.5, value, value * 0.5, value)

        End Set
    End Property

    Private _ShowCheckBox As Boolean = True
    Public Property ShowCheckBox() As Boolean
        Get
            Return _ShowCheckBox
        End Get
        Set(ByVal value As Boolean)
            _ShowCheckBox = value
            ch.Visible = value
        End Set
    End Property

    Private _Textcolor As Color = Color.Black
    Public Property Textcolor() As Color
        Get
            Return _Textcolor
        End Get
        Set(ByVal value As Color)
            _Textcolor = value
            lblText.ForeColor = value
        End Set
    End Property

    Private _TextFont As Font = New Font("Segoe UI", 10)
    Public Property TextFont() As Font
        Get
            Return _TextFont
        End Get
        Set(ByVal value As Font)
            _TextFont = value
            lblText.Font = value
        End Set
    End Property

    Private _Normalcolor As Color = Color.Transparent
    Public Property Normalcolor() As Color
        Get
            Return _Normalcolor
        End Get
        Set(ByVal value As Color)
            _Normalcolor = value
            ' Applied immediately even when the row is Active. The active colour only comes back
            ' on the next mouse leave or Active assignment.
            Me.BackColor = value
        End Set
    End Property

    Private _OnHovercolor As Color = Color.FromArgb(0, 164, 207)
    Public Property OnHovercolor() As Color
        Get
            Return _OnHovercolor
        End Get
        Set(ByVal value As Color)
            ' Only stored here and read by the MouseEnter handler, so a change shows on the next
            ' hover.
            _OnHovercolor = value
        End Set
    End Property

    Private _OnHoverTextColor As Color = Color.Black
    Public Property OnHoverTextColor() As Color
        Get
            Return _OnHoverTextColor
        End Get
        Set(ByVal value As Color)
            _OnHoverTextColor = value
        End Set
    End Property

    Private _Activecolor As Color = Color.White
    Public Property Activecolor() As Color
        Get
            Return _Activecolor
        End Get
        Set(ByVal value As Color)
            _Activecolor = value
        End Set
    End Property

    Private _TextSpace As Integer = 0
    Public Property TextSpace() As Integer
        Get
            Return _TextSpace
        End Get
        Set(value As Integer)
            _TextSpace = value
            plMiddle.Padding = New Padding(_TextSpace, 0, 0, 0)
        End Set
    End Property


    Private _IconLeft As Bitmap = Nothing
    Public Property IconLeft() As Bitmap
        Get
            Return _IconLeft
        End Get
        Set(value As Bitmap)
            _IconLeft = value
            ' A Nothing bitmap hides the whole side panel, so the label takes up the freed space.
            pbLeft.Image = value
            If IsNothing(value) Then
                plLeft.Visible = False
            Else
                plLeft.Visible = True
            End If

        End Set
    End Property


    ''' <summary>
    ''' Used in place of IconLeft while the mouse is over the row. Its presence also decides whether
    ''' the right icon is swapped on hover.
    ''' </summary>
    Private _IconLeft_Active As Bitmap = Nothing
    Public Property IconLeft_Active() As Bitmap
        Get
            Return _IconLeft_Active
        End Get
        Set(ByVal value As Bitmap)
            _IconLeft_Active = value
        End Set
    End Property

    Private _IconRight As Bitmap = Nothing
    Public Property IconRight() As Bitmap
        Get
            Return _IconRight
        End Get
        Set(value As Bitmap)
            _IconRight = value
            pbRight.Image = value
            If IsNothing(value) Then
                plRight.Visible = False
            Else
                plRight.Visible = True

            End If
        End Set
    End Property

    Private _IconRight_Active As Bitmap = Nothing
    Public Property IconRight_Active() As Bitmap
        Get
            Return _IconRight_Active
        End Get
        Set(ByVal value As Bitmap)
            _IconRight_Active = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return ch.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Assigning a different value fires the checkbox's CheckedChanged, so setting this
            ' property in code also raises this control's CheckedChanged event.
            ch.Checked = value
        End Set
    End Property

    Public Property TextMiddle() As String
        Get
            Return lblText.Text
        End Get
        Set(ByVal value As String)
            lblText.Text = value
        End Set
    End Property

    Private _IsForm As Boolean
    Public Property IsForm As Boolean
        Get
            Return _IsForm
        End Get
        Set(value As Boolean)
            _IsForm = value
        End Set
    End Property

    Private _Active As Boolean = False
    Public Overloads Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal value As Boolean)
            _Active = value
            If value = False Then
                Me.BackColor = _Normalcolor
                lblText.ForeColor = _Textcolor
                pbLeft.Image = _IconLeft
            Else
                Me.BackColor = _Activecolor
                lblText.ForeColor = _Textcolor
                pbLeft.Image = _IconLeft
            End If
        End Set
    End Property

    Private _ParentItem As ctrTreeItem = Nothing
    Public Property ParentItem As ctrTreeItem
        Get
            Return _ParentItem
        End Get
        Set(value As ctrTreeItem)
            _ParentItem = value
        End Set
    End Property


    ''' <summary>
    ''' Every child control is wired here, because moving between children fires leave and enter
    ''' pairs. Without this, a hover colour would stay stuck on whichever child the mouse left last.
    ''' </summary>
    Private Sub ctrTreeItem_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, plLeft.MouseLeave, plMiddle.MouseLeave, plRight.MouseLeave, lblText.MouseLeave, pbLeft.MouseLeave, pbRight.MouseLeave, ch.MouseLeave, L_NUM.MouseLeave
        If Active = False Then
            Me.BackColor = _Normalcolor
            lblText.ForeColor = _Textcolor
        Else
            Me.BackColor = _Activecolor
            lblText.ForeColor = _Textcolor
        End If
        pbLeft.Image = _IconLeft

        ' A row whose Name is "OW" keeps whatever right image was last assigned and is never
        ' switched back on leave.
        If Me.Name <> "OW" Then
            pbRight.Image = _IconRight
        End If


    End Sub

    Private Sub ctrTreeItem_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, plLeft.MouseEnter, plMiddle.MouseEnter, plRight.MouseEnter, lblText.MouseEnter, pbLeft.MouseEnter, pbRight.MouseEnter, ch.MouseEnter, L_NUM.MouseEnter
        Me.BackColor = _OnHovercolor
        lblText.ForeColor = _OnHoverTextColor

        ' If no active left icon is set, hovering changes only the colours. If one is set but
        ' IconRight_Active is Nothing, the right picture box is cleared while hovered.
        If Not IsNothing(_IconLeft_Active) Then
            pbLeft.Image = _IconLeft_Active
            If Me.Name <> "OW" Then
                pbRight.Image = _IconRight_Active
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only the two picture boxes, the label and L_NUM are routed here. Clicks on the panels or the
    ''' checkbox raise none of the click events. Double-clicks raise the same events as single
    ''' clicks.
    ''' </summary>
    Private Sub pbLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbLeft.Click, lblText.Click, pbLeft.DoubleClick, lblText.DoubleClick, L_NUM.Click, L_NUM.DoubleClick, pbRight.DoubleClick, pbRight.Click
        If sender Is pbLeft Then
            RaiseEvent Click_IconLeft(Me, e)
        ElseIf sender Is lblText Or sender Is L_NUM Then
            RaiseEvent Click_Middle(Me, e)
        ElseIf sender Is pbRight Then
            RaiseEvent Click_IconRight(Me, e)
        End If
        ' Set after the event is raised, so handlers still see the previous Active value. The row
        ' stays Active until some other code clears it.
        Active = True

    End Sub

    Private Sub ch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch.CheckedChanged
        ' Passes the row itself as sender, so listeners can read Checked or ParentItem without a
        ' cast.
        RaiseEvent CheckedChanged(Me, e)
    End Sub


End Class
