Namespace Views
''' <summary>
''' Shows the setup form's selected page as cells of ButtonSize, each with the icon of the form's
''' AdjustButtonCell, the selected cell marked, and reports clicks and drops by cell (x = column,
''' y = row).
''' </summary>
Public NotInheritable Class GridFrame
    Inherits Control

    ''' <summary>MakeForm's button map holds columns and rows 0 to 20.</summary>
    Private Const CELL_COUNT As Integer = 21

    ''' <summary>
    ''' Raised on a left click inside the map, with the cell's column and row; the matching
    ''' DeleteLink below is raised on a right click instead.
    ''' </summary>
    Public Event ClickGrid(ByVal send As Object, ByVal x As Integer, ByVal y As Integer)
    ''' <summary>
    ''' Carries only the first path of a dropped file list, together with the cell under the drop
    ''' point.
    ''' </summary>
    Public Event DropFile(ByVal send As Object, ByVal drgevent As DragEventArgs, ByVal filePath As String, ByVal x As Integer, ByVal y As Integer)
    Public Event DeleteLink(ByVal send As Object, ByVal x As Integer, ByVal y As Integer)

    Public Sub New()
        ' The grid is repainted whole after every click and drop, so painting into a buffer first
        ' keeps those repaints from flickering.
        DoubleBuffered = True
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The grid must sit on a MakeForm, because both the selection mark and the buttons it
        ' draws come from that form.
        Dim form As MakeForm = CType(FindForm(), MakeForm)
        Dim size As Integer = Model.GlobalValues.ButtonSize

        ' Integer division also counts the part-visible cell at the edge: a height of 150 with
        ' 64-pixel cells gives rows 0 to 2. The bound is capped at 20, so a wide control of 1400
        ' pixels still stops at column 20.
        For y As Integer = 0 To Math.Min(ClientSize.Height \ size, CELL_COUNT - 1)
            For x As Integer = 0 To Math.Min(ClientSize.Width \ size, CELL_COUNT - 1)
                ' DrawRectangle covers width + 1 pixels, so size - 1 keeps each outline inside its
                ' own cell: 63 gives pixels x to x + 63, 64 in all.
                Dim cell As New Rectangle(x * size, y * size, size - 1, size - 1)
                If form.IsSelected(x, y) Then
                    ' The fill comes before the outline so that the gray border stays visible on
                    ' the selected cell.
                    e.Graphics.FillRectangle(Brushes.LightSkyBlue, cell)
                End If
                e.Graphics.DrawRectangle(Pens.Gray, cell)
                Dim button As AdjustButton = form(x, y)
                If button IsNot Nothing AndAlso button.IconImage IsNot Nothing Then
                    ' The image is drawn at its own size; with 64-pixel cells and 48-pixel icons,
                    ' as the default settings give, an offset of 8 centres it: (64 - 48) / 2.
                    e.Graphics.DrawImageUnscaled(button.IconImage, cell.X + 8, cell.Y + 8)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The cell under a point of this control, or Nothing outside the map.
    ''' </summary>
    Private Function CellAt(ByVal pos As Point) As Point?
        ' Integer division maps a point to its cell: (130, 20) with 64-pixel cells gives column 2,
        ' row 0.
        Dim cell As New Point(pos.X \ Model.GlobalValues.ButtonSize, pos.Y \ Model.GlobalValues.ButtonSize)
        ' The sign test is needed because division truncates toward zero, so an x of -10 would
        ' otherwise land in column 0.
        If pos.X < 0 OrElse pos.Y < 0 OrElse cell.X >= CELL_COUNT OrElse cell.Y >= CELL_COUNT Then
            Return Nothing
        End If
        Return cell
    End Function

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim cell As Point? = CellAt(e.Location)
        ' A click outside the map raises nothing and causes no repaint.
        If Not cell.HasValue Then Return
        If e.Button = MouseButtons.Left Then
            RaiseEvent ClickGrid(Me, cell.Value.X, cell.Value.Y)
        ElseIf e.Button = MouseButtons.Right Then
            RaiseEvent DeleteLink(Me, cell.Value.X, cell.Value.Y)
        End If
        ' Repaints after either button so a new selection or a removed icon shows; a middle click
        ' repaints as well.
        Invalidate()
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        ' Only a file list is offered the Copy effect; any other data keeps the effect it arrived
        ' with, so that drop is refused.
        If drgevent.Data.GetDataPresent(DataFormats.FileDrop) Then
            drgevent.Effect = DragDropEffects.Copy
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(ByVal drgevent As DragEventArgs)
        MyBase.OnDragDrop(drgevent)
        Dim files() As String = CType(drgevent.Data.GetData(DataFormats.FileDrop), String())
        ' Drag events give screen coordinates, so the point is first turned into this control's
        ' coordinates.
        Dim cell As Point? = CellAt(PointToClient(New Point(drgevent.X, drgevent.Y)))
        If files Is Nothing OrElse Not cell.HasValue Then Return
        RaiseEvent DropFile(Me, drgevent, files(0), cell.Value.X, cell.Value.Y)
        Invalidate()
    End Sub
End Class
End Namespace
