' Builds a vertical stack of menu groups from two DataTables. Each dtMenu row, taken in sortkey
' order, becomes one ctrMenu in column 0 of tbl. Its tiles come from the dtMenuDetail rows whose
' Status equals that group's Text. Set dtMenu, dtMenuDetail and IMGPath before calling AddMenu. A
' tile click passes up through ctrMenu.Click_Menu to this control's Click_Menu.
Imports System.Data

Public Class ctrHome
    Public dtMenu As DataTable
    Public dtMenuDetail As DataTable

    ''' <summary>
    ''' Prefix joined directly to FrmSysName, so it must end in its own separator: "img\" gives
    ''' "img\&lt;FrmSysName&gt;_HOME.PNG".
    ''' </summary>
    Public IMGPath As String = ""

    Public Event Click_Menu(sender As Object, e As EventArgs)

    Private _MenuHeight As Integer = 150
    Property MenuHeight() As Integer
        Get
            Return _MenuHeight
        End Get
        Set(ByVal value As Integer)
            _MenuHeight = value
            ' Existing rows are resized here, and AddMenu reads _MenuHeight for rows added later.
            For Each r As RowStyle In tbl.RowStyles
                r.Height = value
            Next
        End Set
    End Property

    Public Sub AddMenu()
        ' With no dtMenu, nothing is added and tbl stays as it is.
        If IsNothing(dtMenu) Then Exit Sub

        dtMenu.Rows.Cast(Of DataRow).OrderBy(Function(r) r("sortkey")).ToList.ForEach(
            Sub(r)
                Dim Menu As New ctrMenu()
                With Menu
                    .BorderColor = Color.Black
                    .BorderWidth = 2
                    .PaddingInside = 5
                    .Dock = DockStyle.Fill

                    .HeaderHeight = 20
                    .HeaderText = r("Text")
                    .HeaderTextColor = Color.Black
                    .HeaderTextFont = New Font("Microsoft Sans Serif", 10, FontStyle.Bold Or FontStyle.Underline)
                    .MenuDetailTextFont = New Font("Microsoft Sans Serif", 6, FontStyle.Bold)
                    .MenuDetailOnHoverColor = Color.Gray
                    .MenuDetailOnHoverTextColor = Color.Black
                    .MenuDetailTextColor = Color.Black

                    .IMGZoom = 20

                    ' A group with no matching detail rows is still added, with no tiles.
                    dtMenuDetail.Rows.Cast(Of DataRow).Where(Function(r1) r1("Status") = r("text")).OrderBy(Function(r1) r1("SortKey")).ToList.ForEach(
                        Sub(r1)
                            ' FrmSysName becomes the tile's control name and picks both image
                            ' files; FrmName is the caption shown.
                            .AddMenuDetails(r1("FrmSysName"), r1("FrmName"), IMGPath & r1("FrmSysName") & "_HOME.PNG", IMGPath & r1("FrmSysName") & "_HOME_HOVER.PNG")
                        End Sub)

                    ' Every group's clicks funnel into the one MenuClick below.
                    AddHandler .Click_Menu, AddressOf MenuClick
                End With

                ' The row index is the current child count, so each call to AddMenu appends its
                ' groups after any already present. Each new row gets the menu height.
                If tbl.RowStyles.Count <= tbl.Controls.Count Then tbl.RowStyles.Add(New RowStyle(SizeType.Absolute, _MenuHeight))
                tbl.Controls.Add(Menu, 0, tbl.Controls.Count)
            End Sub)

    End Sub

    ''' <summary>
    ''' Passes on the sender and arguments it got, unchanged, so handlers see what the tile's group
    ''' raised.
    ''' </summary>
    Private Sub MenuClick(sender As Object, e As EventArgs)
        RaiseEvent Click_Menu(sender, e)
    End Sub
End Class
