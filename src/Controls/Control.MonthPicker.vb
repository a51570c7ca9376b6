' Paints a month picker through pluggable renderers: MonthPickerRenderer defines one paint hook
' per visual part, and DefaultRenderer and Windows7CalendarRenderer fill those hooks in.
' DefaultRenderer takes every colour from a MonthPickerColorTable, while Windows7CalendarRenderer
' ignores the table and uses its own fixed palette. Colours travel as SelectableColor, which holds
' one GradientColor each for the normal, hovering and selected states, and GradientColor turns a
' top/bottom pair into brushes and pens sized to the area being painted. SetMonthPicker must be
' called before any hook runs, because the state checks and text drawing read the picker's
' selected month, hover state and font.
Imports System.Drawing.Drawing2D
Namespace Controls
    ''' <summary>
    ''' Chooses each part's look with fixed colours from its nested Colors class and draws month
    ''' cells as inset rounded rectangles; the header and year-button backgrounds are left
    ''' unpainted.
    ''' </summary>
    Public Class Windows7CalendarRenderer
        Inherits MonthPickerRenderer
        ''' <summary>
        ''' Shared fields are initialized in declaration order, so the two SelectableColor fields
        ''' must stay below the colours they read, or they would capture default, empty colours.
        ''' </summary>
        Private Class Colors
            Public Shared Background As Color = Color.White
            Public Shared Border As Color = System.Drawing.Color.FromArgb(151, 151, 151)
            Public Shared Text As Color = Color.Black
            Public Shared SelectedText As Color = Color.FromArgb(0, 102, 204)
            Public Shared HoveringMonthBorder As Color = Color.FromArgb(185, 215, 252)
            Public Shared HoveringMonthBackgroundTop As Color = Color.FromArgb(253, 254, 255)
            Public Shared HoveringMonthBackgroundBottom As Color = Color.FromArgb(243, 248, 255)
            Public Shared SelectedMonthBorder As Color = Color.FromArgb(132, 172, 221)
            Public Shared SelectedMonthBackgroundTop As Color = Color.FromArgb(242, 248, 255)
            Public Shared SelectedMonthBackgroundBottom As Color = Color.FromArgb(208, 229, 255)
            ''' <summary>
            ''' Normal is a flat white gradient, hovering and selected each run from their Top
            ''' colour down to their Bottom colour.
            ''' </summary>
            Public Shared MonthCellBackground As SelectableColor = New SelectableColor(Color.White, Color.White, HoveringMonthBackgroundTop, HoveringMonthBackgroundBottom, SelectedMonthBackgroundTop, SelectedMonthBackgroundBottom)
            ''' <summary>
            ''' The single colours widen to GradientColor, so each state gets a solid border with
            ''' the same top and bottom.
            ''' </summary>
            Public Shared MonthCellBorder As SelectableColor = New SelectableColor(Color.White, HoveringMonthBorder, SelectedMonthBorder)
        End Class

        ''' <summary>
        ''' Fills only the clip rectangle, so a partial repaint leaves the rest of the control
        ''' untouched.
        ''' </summary>
        Public Overrides Sub OnPaintControlBackground(e As PaintEventArgs)
            Using brush As SolidBrush = New SolidBrush(Windows7CalendarRenderer.Colors.Background)
                e.Graphics.FillRectangle(brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Outlines the clip rectangle one pixel in from each edge.
        ''' </summary>
        Public Overrides Sub OnPaintControlBorder(e As PaintEventArgs)
            Dim rect As Rectangle = e.ClipRectangle
            ' DrawRectangle covers width+1 pixels, so the inset keeps the right and bottom edges
            ' visible, e.g. a 100x50 clip becomes 1,1,98,48 and the outline spans x 1 to 99.
            rect.Inflate(-1, -1)
            Using pen As Pen = New Pen(Windows7CalendarRenderer.Colors.Border)
                e.Graphics.DrawRectangle(pen, rect)
            End Using
        End Sub

        ''' <summary>
        ''' Left empty, so this renderer draws no header fill; the control background shows through.
        ''' </summary>
        Public Overrides Sub OnPaintHeaderBackground(e As PaintEventArgs)

        End Sub


        ''' <summary>
        ''' Left empty, so no header outline is drawn.
        ''' </summary>
        Public Overrides Sub OnPaintHeaderBorder(e As PaintEventArgs)

        End Sub


        ''' <summary>
        ''' Picks the cell gradient by state and fills a rounded rectangle inset from the cell
        ''' edges.
        ''' </summary>
        Public Overrides Sub OnPaintMonthBackground(e As PaintEventArgs, month As Integer)
            Dim [color] As GradientColor

            ' Selected is tested first, so a month that is both selected and hovered shows the
            ' selected gradient.
            If IsMonthSelected(month) Then
                [color] = Windows7CalendarRenderer.Colors.MonthCellBackground.Selected
            ElseIf IsMonthHovering(month) Then
                [color] = Windows7CalendarRenderer.Colors.MonthCellBackground.Hovering
            Else
                [color] = Windows7CalendarRenderer.Colors.MonthCellBackground.Normal
            End If

            Dim rect As Rectangle = e.ClipRectangle
            ' Shrinks the cell by four pixels per side, e.g. a 60x40 cell becomes 52x32 at offset
            ' 4,4, leaving a gap between neighbouring cells.
            rect.Inflate(-4, -4)
            Using brush As Drawing2D.LinearGradientBrush = [color].GetBrush(rect, LinearGradientMode.Vertical)
                DrawingHelpers.FillRoundedRectangle(e.Graphics, brush, rect.X, rect.Y, rect.Width, rect.Height, 2)
            End Using
        End Sub

        ''' <summary>
        ''' Same state order and inset as the background, so the border traces the edge of the
        ''' filled shape.
        ''' </summary>
        Public Overrides Sub OnPaintMonthBorder(e As PaintEventArgs, month As Integer)
            Dim [color] As GradientColor

            If IsMonthSelected(month) Then
                [color] = Windows7CalendarRenderer.Colors.MonthCellBorder.Selected
            ElseIf IsMonthHovering(month) Then
                [color] = Windows7CalendarRenderer.Colors.MonthCellBorder.Hovering
            Else
                [color] = Windows7CalendarRenderer.Colors.MonthCellBorder.Normal
            End If

            Dim rect As Rectangle = e.ClipRectangle
            rect.Inflate(-4, -4)
            ' The pen gradient spans the full clip rectangle, while the path is drawn on the inset
            ' rectangle.
            Using pen As Drawing.Pen = [color].GetPen(e.ClipRectangle, 1, LinearGradientMode.Vertical)
                DrawingHelpers.DrawRoundedRectangle(e.Graphics, pen, rect.X, rect.Y, rect.Width, rect.Height, 2)
            End Using
        End Sub

        ''' <summary>
        ''' Text colour depends on hover alone; a selected month that is not hovered is drawn in the
        ''' normal text colour.
        ''' </summary>
        Public Overrides Sub OnPaintMonthText(e As PaintEventArgs, name As String, month As Integer)
            Dim color As Color

            If IsMonthHovering(month) Then
                color = Windows7CalendarRenderer.Colors.SelectedText
            Else
                color = Windows7CalendarRenderer.Colors.Text
            End If

            Using brush As SolidBrush = New SolidBrush(color)
                DrawingHelpers.DrawCenteredString(e.Graphics, name, brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Draws a "&gt;" glyph centred in the button, switching to the highlight colour while the
        ''' mouse is over it.
        ''' </summary>
        Public Overrides Sub OnPaintNextYearButtonArrow(e As PaintEventArgs, mouseHovering As Boolean)
            Dim color As Color

            If mouseHovering Then
                color = Windows7CalendarRenderer.Colors.SelectedText
            Else
                color = Windows7CalendarRenderer.Colors.Text
            End If

            Using brush As SolidBrush = New SolidBrush(color)
                DrawingHelpers.DrawCenteredString(e.Graphics, ">", brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Mirror of the next-year arrow, drawing "&lt;" with the same hover colouring.
        ''' </summary>
        Public Overrides Sub OnPaintPreviousYearButtonArrow(e As PaintEventArgs, mouseHovering As Boolean)
            Dim color As Color

            If mouseHovering Then
                color = Windows7CalendarRenderer.Colors.SelectedText
            Else
                color = Windows7CalendarRenderer.Colors.Text
            End If

            Using brush As SolidBrush = New SolidBrush(color)
                DrawingHelpers.DrawCenteredString(e.Graphics, "<", brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Left empty, so year buttons get no background of their own.
        ''' </summary>
        Public Overrides Sub OnPaintYearButtonBackground(e As PaintEventArgs, mouseHovering As Boolean)

        End Sub

        ''' <summary>
        ''' Left empty, so the year label sits directly on the control background.
        ''' </summary>
        Public Overrides Sub OnPaintYearLabelBackground(e As PaintEventArgs, mouseHovering As Boolean)

        End Sub

        ''' <summary>
        ''' Centres the year string, using the highlight colour while hovered.
        ''' </summary>
        Public Overrides Sub OnPaintYearLabelText(e As PaintEventArgs, year As String, mouseHovering As Boolean)
            Dim color As Color

            If mouseHovering Then
                color = Windows7CalendarRenderer.Colors.SelectedText
            Else
                color = Windows7CalendarRenderer.Colors.Text
            End If

            Using brush As SolidBrush = New SolidBrush(color)
                DrawingHelpers.DrawCenteredString(e.Graphics, year, brush, e.ClipRectangle)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Top and bottom colour pair used for both solid and vertical or horizontal gradient painting;
    ''' a single colour is stored as equal top and bottom.
    ''' </summary>
    Public Class GradientColor
        ''' <summary>
        ''' Color.Empty gives both ends the empty colour.
        ''' </summary>
        Public Sub New()
            Me.New(Color.Empty)
        End Sub

        Public Sub New(singleColor As Color)
            Me.Top = singleColor
            Me.Bottom = singleColor
        End Sub

        ''' <summary>
        ''' Chains to the single-colour constructor, which sets both ends to top, then overwrites
        ''' Bottom.
        ''' </summary>
        Public Sub New(top As Color, bottom As Color)
            Me.New(top)
            Me.Bottom = bottom
        End Sub

        Public Property Top As Color

        Public Property Bottom As Color

        ''' <summary>
        ''' True only when the two ends differ; a GradientColor built from one colour returns False.
        ''' </summary>
        Public Function IsGradient() As Boolean
            Return Top <> Bottom
        End Function

        ''' <summary>
        ''' Returns a new instance with the ends swapped, leaving this one unchanged.
        ''' </summary>
        Public Function Reverse() As GradientColor
            Return New GradientColor(Me.Bottom, Me.Top)
        End Function

        ''' <summary>
        ''' LinearGradientBrush throws for a rectangle with zero width or height, so callers must
        ''' not pass an empty clip rectangle.
        ''' </summary>
        Public Function GetBrush(rect As Rectangle, Optional linearGradientMode As LinearGradientMode = LinearGradientMode.Vertical) As LinearGradientBrush
            Return New LinearGradientBrush(rect, Me.Top, Me.Bottom, linearGradientMode)
        End Function

        ''' <summary>
        ''' Width is in pixels and the gradient follows the same rectangle and direction as
        ''' GetBrush.
        ''' </summary>
        Public Function GetPen(rect As Rectangle, Optional width As Integer = 1, Optional linearGradientMode As LinearGradientMode = LinearGradientMode.Vertical) As Pen
            ' The pen keeps its own copy of the brush, so the brush is released here.
            Using brush As LinearGradientBrush = Me.GetBrush(rect, linearGradientMode)
                Return New Pen(brush, width)
            End Using
        End Function

        ''' <summary>
        ''' Lets a plain Color be assigned or returned wherever a GradientColor is expected, as the
        ''' colour table properties do.
        ''' </summary>
        Public Shared Widening Operator CType(color As Color) As GradientColor
            Return New GradientColor(color)
        End Operator
    End Class

    ''' <summary>
    ''' Groups the GradientColor for each of the three interaction states; the constructors fill any
    ''' state not given from one that is.
    ''' </summary>
    Public Class SelectableColor
        ''' <summary>
        ''' Color.Empty widens to GradientColor, so this chains to the one-argument constructor and
        ''' all three states share one empty gradient.
        ''' </summary>
        Public Sub New()
            Me.New(Color.Empty)
        End Sub

        Public Sub New(normal As GradientColor)
            Me.Normal = normal
            Me.Selected = normal
            Me.Hovering = normal
        End Sub

        ''' <summary>
        ''' Selected falls back to the hovering gradient when only two states are given.
        ''' </summary>
        Public Sub New(normal As GradientColor, hovering As GradientColor)
            Me.Normal = normal
            Me.Hovering = hovering
            Me.Selected = hovering
        End Sub

        Public Sub New(normal As GradientColor, hovering As GradientColor, selected As GradientColor)
            Me.Normal = normal
            Me.Hovering = hovering
            Me.Selected = selected
        End Sub

        ''' <summary>
        ''' Builds three separate two-colour gradients, one per state, in normal, hovering, selected
        ''' order.
        ''' </summary>
        Public Sub New(normalTop As Color, normalBottom As Color, hoveringTop As Color, hoveringBottom As Color, selectedTop As Color, selectedBottom As Color)
            Me.New(New GradientColor(normalTop, normalBottom), New GradientColor(hoveringTop, hoveringBottom), New GradientColor(selectedTop, selectedBottom))
        End Sub

        Public Property Normal As GradientColor

        Public Property Selected As GradientColor

        Public Property Hovering As GradientColor

        ''' <summary>
        ''' A single Color widens first to GradientColor and then to a SelectableColor whose three
        ''' states are the same object.
        ''' </summary>
        Public Shared Widening Operator CType(color As Color) As SelectableColor
            Return New SelectableColor(color)
        End Operator
    End Class

    ''' <summary>
    ''' Full set of colours a table-driven renderer reads; every property must be supplied by a
    ''' subclass.
    ''' </summary>
    Public MustInherit Class MonthPickerColorTable
        Public MustOverride ReadOnly Property ControlBackground As GradientColor

        Public MustOverride ReadOnly Property ControlBorder As GradientColor

        Public MustOverride ReadOnly Property HeaderBackground As GradientColor

        Public MustOverride ReadOnly Property HeaderBorder As GradientColor

        Public MustOverride ReadOnly Property MonthCellBackground As SelectableColor

        Public MustOverride ReadOnly Property MonthBorder As SelectableColor

        Public MustOverride ReadOnly Property MonthNameText As SelectableColor

        Public MustOverride ReadOnly Property YearBrowseButtonBackground As SelectableColor

        Public MustOverride ReadOnly Property YearBrowseButtonArrow As SelectableColor

        Public MustOverride ReadOnly Property YearLabelBackground As SelectableColor

        Public MustOverride ReadOnly Property YearLabelText As SelectableColor

    End Class

    ''' <summary>
    ''' Base for all renderers; a concrete renderer overrides every paint hook and uses the state
    ''' helpers and drawing helpers below.
    ''' </summary>
    Public MustInherit Class MonthPickerRenderer
        ''' <summary>
        ''' Assigned only through SetMonthPicker; stays Nothing until then, and the state checks and
        ''' text drawing read it.
        ''' </summary>
        Private _MonthPicker As MonthPicker
        Private _ColorTable As MonthPickerColorTable
        ''' <summary>
        ''' Created in the constructor with a back reference to this renderer so it can reach the
        ''' picker's font.
        ''' </summary>
        Private _Helper As Helpers

        ''' <summary>
        ''' Every constructor path runs this, so DrawingHelpers is never Nothing.
        ''' </summary>
        Protected Sub New()
            _Helper = New Helpers(Me)
        End Sub

        ''' <summary>
        ''' A Nothing table is allowed; ColorTable substitutes the default on first read.
        ''' </summary>
        Protected Sub New(colorTable As MonthPickerColorTable)
            Me.New()
            Me._ColorTable = colorTable
        End Sub

        ''' <summary>
        ''' Friend, so only code in this assembly can attach the renderer to a picker.
        ''' </summary>
        Friend Sub SetMonthPicker(monthPicker As MonthPicker)
            Me._MonthPicker = monthPicker
        End Sub

        Public ReadOnly Property MonthPicker As MonthPicker
            Get
                Return Me._MonthPicker
            End Get
        End Property

        ''' <summary>
        ''' Creates a DefaultColorTable on first access when none was supplied, and keeps returning
        ''' that same instance afterwards.
        ''' </summary>
        Public ReadOnly Property ColorTable As MonthPickerColorTable
            Get
                If Me._ColorTable Is Nothing Then Me._ColorTable = New DefaultColorTable
                Return Me._ColorTable
            End Get
        End Property

        Protected ReadOnly Property DrawingHelpers As Helpers
            Get
                Return Me._Helper
            End Get
        End Property

        ''' <summary>
        ''' Compares the month number directly with the picker's SelectedMonth.
        ''' </summary>
        Public Function IsMonthSelected(month As Integer) As Boolean
            Return Me.MonthPicker.SelectedMonth = month
        End Function

        ''' <summary>
        ''' Compares against month - 1, so a month number passed here matches a hover value one
        ''' lower, e.g. month 3 is hovering when HoveringMonth is 2.
        ''' </summary>
        Public Function IsMonthHovering(month As Integer) As Boolean
            Return Me.MonthPicker.MonthsPanel.HoveringMonth = (month - 1)
        End Function

        Public MustOverride Sub OnPaintControlBackground(e As PaintEventArgs)

        Public MustOverride Sub OnPaintHeaderBackground(e As PaintEventArgs)

        Public MustOverride Sub OnPaintControlBorder(e As PaintEventArgs)

        Public MustOverride Sub OnPaintHeaderBorder(e As PaintEventArgs)

        Public MustOverride Sub OnPaintMonthBackground(e As PaintEventArgs, month As Integer)

        Public MustOverride Sub OnPaintMonthBorder(e As PaintEventArgs, month As Integer)

        Public MustOverride Sub OnPaintMonthText(e As PaintEventArgs, name As String, month As Integer)

        Public MustOverride Sub OnPaintYearButtonBackground(e As PaintEventArgs, mouseHovering As Boolean)

        Public MustOverride Sub OnPaintYearLabelBackground(e As PaintEventArgs, mouseHovering As Boolean)

        Public MustOverride Sub OnPaintPreviousYearButtonArrow(e As PaintEventArgs, mouseHovering As Boolean)

        Public MustOverride Sub OnPaintNextYearButtonArrow(e As PaintEventArgs, mouseHovering As Boolean)

        Public MustOverride Sub OnPaintYearLabelText(e As PaintEventArgs, year As String, mouseHovering As Boolean)

        ''' <summary>
        ''' Shared drawing routines for renderers; text drawing uses the owning picker's font, so it
        ''' needs SetMonthPicker to have been called.
        ''' </summary>
        Protected Class Helpers
            Private _Renderer As MonthPickerRenderer

            Public Sub New(renderer As MonthPickerRenderer)
                Me._Renderer = renderer
            End Sub

            ''' <summary>
            ''' Centres the text horizontally and vertically in rect, and the format object is
            ''' disposed after the single draw.
            ''' </summary>
            Public Sub DrawCenteredString(g As Graphics, text As String, brush As Brush, rect As Rectangle)
                Using sf As StringFormat = StringFormat.GenericDefault
                    sf.LineAlignment = StringAlignment.Center
                    sf.Alignment = StringAlignment.Center
                    g.DrawString(text, _Renderer.MonthPicker.Font, brush, rect, sf)
                End Using
            End Sub

            ''' <summary>
            ''' Outlines a rounded rectangle by joining four straight edges and four quarter-circle
            ''' arcs, each arc in a square of side radius*2 at a corner.
            ''' </summary>
            Public Sub DrawRoundedRectangle(g As Graphics, p As Pen, x As Single, y As Single, width As Single, height As Single, radius As Single)
                Using path As GraphicsPath = New GraphicsPath()
                    ' The segments are added clockwise from the top edge, and GraphicsPath joins
                    ' each one to the previous, so arcs begin at 270, 0, 90 and 180 degrees, each
                    ' sweeping 90.
                    path.AddLine(x + radius, y, x + width - (radius * 2), y)
                    path.AddArc(x + width - (radius * 2), y, radius * 2, radius * 2, 270, 90)
                    path.AddLine(x + width, y + radius, x + width, y + height - (radius * 2))
                    path.AddArc(x + width - (radius * 2), y + height - (radius * 2), radius * 2, radius * 2, 0, 90)
                    path.AddLine(x + width - (radius * 2), y + height, x + radius, y + height)
                    path.AddArc(x, y + height - (radius * 2), radius * 2, radius * 2, 90, 90)
                    path.AddLine(x, y + height - (radius * 2), x, y + radius)
                    path.AddArc(x, y, radius * 2, radius * 2, 180, 90)
                    ' Closing the figure joins the top-left arc back to the start of the top edge.
                    path.CloseFigure()
                    ' Anti-aliasing smooths the curved corners.
                    g.SmoothingMode = SmoothingMode.AntiAlias
                    g.DrawPath(p, path)
                    ' The Graphics is left in Default smoothing mode afterwards, whatever mode it
                    ' had on entry.
                    g.SmoothingMode = SmoothingMode.Default
                End Using
            End Sub

            ''' <summary>
            ''' Same path as DrawRoundedRectangle, filled with the brush instead of outlined.
            ''' </summary>
            Public Sub FillRoundedRectangle(g As Graphics, b As Brush, x As Single, y As Single, width As Single, height As Single, radius As Single)
                Using path As GraphicsPath = New GraphicsPath()
                    path.AddLine(x + radius, y, x + width - (radius * 2), y)
                    path.AddArc(x + width - (radius * 2), y, radius * 2, radius * 2, 270, 90)
                    path.AddLine(x + width, y + radius, x + width, y + height - (radius * 2))
                    path.AddArc(x + width - (radius * 2), y + height - (radius * 2), radius * 2, radius * 2, 0, 90)
                    path.AddLine(x + width - (radius * 2), y + height, x + radius, y + height)
                    path.AddArc(x, y + height - (radius * 2), radius * 2, radius * 2, 90, 90)
                    path.AddLine(x, y + height - (radius * 2), x, y + radius)
                    path.AddArc(x, y, radius * 2, radius * 2, 180, 90)
                    path.CloseFigure()
                    g.SmoothingMode = SmoothingMode.AntiAlias
                    g.FillPath(b, path)
                    g.SmoothingMode = SmoothingMode.Default
                End Using
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' Colour values used when a renderer is created without a table; each property builds new
    ''' objects on every read.
    ''' </summary>
    Public Class DefaultColorTable
        Inherits MonthPickerColorTable

        Public Overrides ReadOnly Property ControlBackground As GradientColor
            Get
                ' SystemColors.Control widens to a flat gradient, so the control background
                ' follows the system theme.
                Return SystemColors.Control
            End Get
        End Property

        Public Overrides ReadOnly Property HeaderBackground As GradientColor
            Get
                Return New GradientColor(Color.White, Color.LightGray)
            End Get
        End Property

        Public Overrides ReadOnly Property MonthCellBackground As SelectableColor
            Get
                ' Normal cells fade from white to light grey; hovering uses Highlight at alpha 50
                ' so it shows what lies beneath, and selected is solid Highlight.
                Return New SelectableColor(Color.White, Color.LightGray, Color.FromArgb(50, SystemColors.Highlight), Color.FromArgb(50, SystemColors.Highlight), SystemColors.Highlight, SystemColors.Highlight)
            End Get
        End Property

        ''' <summary>
        ''' Starts from the empty default, then sets normal to transparent and hovering to the
        ''' header gradient turned upside down; Selected keeps the empty colour.
        ''' </summary>
        Public Overrides ReadOnly Property YearBrowseButtonBackground As SelectableColor
            Get
                Dim sc As New SelectableColor
                sc.Normal = Color.Transparent
                ' Reverse swaps the header's white-to-light-grey gradient, so a hovered button
                ' shades from light grey at the top to white.
                sc.Hovering = Me.HeaderBackground.Reverse
                Return sc
            End Get
        End Property

        Public Overrides ReadOnly Property YearLabelBackground As SelectableColor
            Get
                ' One transparent colour for all states leaves the label background invisible
                ' however the mouse moves.
                Return Color.Transparent
            End Get
        End Property

        Public Overrides ReadOnly Property MonthBorder As SelectableColor
            Get
                Return Color.Gray
            End Get
        End Property

        Public Overrides ReadOnly Property MonthNameText As SelectableColor
            Get
                Return New SelectableColor(SystemColors.ControlText, SystemColors.ControlText, SystemColors.HighlightText)
            End Get
        End Property

        Public Overrides ReadOnly Property YearBrowseButtonArrow As SelectableColor
            Get
                ' Reuses the year label text colours, so arrows and year text always match.
                Return Me.YearLabelText
            End Get
        End Property

        Public Overrides ReadOnly Property YearLabelText As SelectableColor
            Get
                ' The two-argument constructor copies the hovering colour into selected, so all
                ' three states are ControlText.
                Return New SelectableColor(SystemColors.ControlText, SystemColors.ControlText)
            End Get
        End Property

        Public Overrides ReadOnly Property ControlBorder As GradientColor
            Get
                Return Color.Transparent
            End Get
        End Property

        ''' <summary>
        ''' Derived from MonthBorder, so the header outline is the same grey as the normal month
        ''' border.
        ''' </summary>
        Public Overrides ReadOnly Property HeaderBorder As GradientColor
            Get
                Return Me.MonthBorder.Normal
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Table-driven renderer: every hook picks a state from the table's SelectableColor and paints
    ''' with a brush or pen built over the clip rectangle.
    ''' </summary>
    Public Class DefaultRenderer
        Inherits MonthPickerRenderer

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(colorTable As MonthPickerColorTable)
            MyBase.New(colorTable)
        End Sub

        ''' <summary>
        ''' Brushes are created per call and disposed at once, so changes to the table show up on
        ''' the next paint.
        ''' </summary>
        Public Overrides Sub OnPaintControlBackground(e As System.Windows.Forms.PaintEventArgs)
            Using brush As Drawing2D.LinearGradientBrush = Me.ColorTable.ControlBackground.GetBrush(e.ClipRectangle)
                e.Graphics.FillRectangle(brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Text is drawn through a gradient brush, so a two-colour entry shades the glyphs from top
        ''' to bottom; selected beats hovering.
        ''' </summary>
        Public Overrides Sub OnPaintMonthText(e As System.Windows.Forms.PaintEventArgs, name As String, month As Integer)
            Dim color As GradientColor
            If Me.IsMonthSelected(month) Then
                color = Me.ColorTable.MonthNameText.Selected
            ElseIf Me.IsMonthHovering(month) Then
                color = Me.ColorTable.MonthNameText.Hovering
            Else
                color = Me.ColorTable.MonthNameText.Normal
            End If
            Using brush As Drawing2D.LinearGradientBrush = color.GetBrush(e.ClipRectangle)
                Me.DrawingHelpers.DrawCenteredString(e.Graphics, name, brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Fills the whole clip rectangle with no inset, unlike the Windows 7 renderer's rounded
        ''' cells.
        ''' </summary>
        Public Overrides Sub OnPaintMonthBackground(e As System.Windows.Forms.PaintEventArgs, month As Integer)
            Dim color As GradientColor
            If Me.IsMonthSelected(month) Then
                color = Me.ColorTable.MonthCellBackground.Selected
            ElseIf Me.IsMonthHovering(month) Then
                color = Me.ColorTable.MonthCellBackground.Hovering
            Else
                color = Me.ColorTable.MonthCellBackground.Normal
            End If
            Using brush As Drawing2D.LinearGradientBrush = color.GetBrush(e.ClipRectangle)
                e.Graphics.FillRectangle(brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Outlines the clip rectangle with a one-pixel pen whose colour follows the same selected,
        ''' hovering, normal order.
        ''' </summary>
        Public Overrides Sub OnPaintMonthBorder(e As System.Windows.Forms.PaintEventArgs, month As Integer)
            Dim color As GradientColor
            If Me.IsMonthSelected(month) Then
                color = Me.ColorTable.MonthBorder.Selected
            ElseIf Me.IsMonthHovering(month) Then
                color = Me.ColorTable.MonthBorder.Hovering
            Else
                color = Me.ColorTable.MonthBorder.Normal
            End If
            Using pen As Pen = color.GetPen(e.ClipRectangle)
                e.Graphics.DrawRectangle(pen, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Fills the header and then outlines it with the same gradient; HeaderBorder is applied
        ''' separately in OnPaintHeaderBorder.
        ''' </summary>
        Public Overrides Sub OnPaintHeaderBackground(e As System.Windows.Forms.PaintEventArgs)
            Using brush As LinearGradientBrush = Me.ColorTable.HeaderBackground.GetBrush(e.ClipRectangle)
                e.Graphics.FillRectangle(brush, e.ClipRectangle)
            End Using

            ' The outline shares the fill's gradient, so it blends into the fill instead of
            ' standing out.
            Using pen As Pen = Me.ColorTable.HeaderBackground.GetPen(e.ClipRectangle)
                e.Graphics.DrawRectangle(pen, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Year buttons have only two states; the table's Selected entry is never read here.
        ''' </summary>
        Public Overrides Sub OnPaintYearButtonBackground(e As System.Windows.Forms.PaintEventArgs, mouseHovering As Boolean)
            Dim color As GradientColor
            If mouseHovering Then
                color = Me.ColorTable.YearBrowseButtonBackground.Hovering
            Else
                color = Me.ColorTable.YearBrowseButtonBackground.Normal
            End If
            Using brush As Drawing2D.LinearGradientBrush = color.GetBrush(e.ClipRectangle)
                e.Graphics.FillRectangle(brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Arrow glyph colour comes from YearBrowseButtonArrow, which in the default table mirrors
        ''' the year label text.
        ''' </summary>
        Public Overrides Sub OnPaintNextYearButtonArrow(e As System.Windows.Forms.PaintEventArgs, mouseHovering As Boolean)
            Dim color As GradientColor
            If mouseHovering Then
                color = Me.ColorTable.YearBrowseButtonArrow.Hovering
            Else
                color = Me.ColorTable.YearBrowseButtonArrow.Normal
            End If
            Using brush As Drawing2D.LinearGradientBrush = color.GetBrush(e.ClipRectangle)
                Me.DrawingHelpers.DrawCenteredString(e.Graphics, ">", brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Same colouring as the next-year arrow, drawing "&lt;" instead.
        ''' </summary>
        Public Overrides Sub OnPaintPreviousYearButtonArrow(e As System.Windows.Forms.PaintEventArgs, mouseHovering As Boolean)
            Dim color As GradientColor
            If mouseHovering Then
                color = Me.ColorTable.YearBrowseButtonArrow.Hovering
            Else
                color = Me.ColorTable.YearBrowseButtonArrow.Normal
            End If
            Using brush As Drawing2D.LinearGradientBrush = color.GetBrush(e.ClipRectangle)
                Me.DrawingHelpers.DrawCenteredString(e.Graphics, "<", brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' With the default table both states are transparent, so this fill leaves the area
        ''' unchanged.
        ''' </summary>
        Public Overrides Sub OnPaintYearLabelBackground(e As System.Windows.Forms.PaintEventArgs, mouseHovering As Boolean)
            Dim color As GradientColor
            If mouseHovering Then
                color = Me.ColorTable.YearLabelBackground.Hovering
            Else
                color = Me.ColorTable.YearLabelBackground.Normal
            End If
            Using brush As Drawing2D.LinearGradientBrush = color.GetBrush(e.ClipRectangle)
                e.Graphics.FillRectangle(brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Year text is coloured by hover state alone and centred in the label area.
        ''' </summary>
        Public Overrides Sub OnPaintYearLabelText(e As System.Windows.Forms.PaintEventArgs, year As String, mouseHovering As Boolean)
            Dim color As GradientColor
            If mouseHovering Then
                color = Me.ColorTable.YearLabelText.Hovering
            Else
                color = Me.ColorTable.YearLabelText.Normal
            End If
            Using brush As Drawing2D.LinearGradientBrush = color.GetBrush(e.ClipRectangle)
                Me.DrawingHelpers.DrawCenteredString(e.Graphics, year, brush, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Default table's control border is transparent, so this draws nothing visible unless
        ''' another table supplies a colour.
        ''' </summary>
        Public Overrides Sub OnPaintControlBorder(e As System.Windows.Forms.PaintEventArgs)
            Using pen As Pen = Me.ColorTable.ControlBorder.GetPen(e.ClipRectangle)
                e.Graphics.DrawRectangle(pen, e.ClipRectangle)
            End Using
        End Sub

        ''' <summary>
        ''' Uses HeaderBorder, which the default table takes from MonthBorder's normal grey.
        ''' </summary>
        Public Overrides Sub OnPaintHeaderBorder(e As System.Windows.Forms.PaintEventArgs)
            Using pen As Pen = Me.ColorTable.HeaderBorder.GetPen(e.ClipRectangle)
                e.Graphics.DrawRectangle(pen, e.ClipRectangle)
            End Using
        End Sub
    End Class
End Namespace
