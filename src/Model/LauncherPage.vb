' Builds a fixed-size grid of buttons from a Page element. Its attributes give the name, title and
' column and row counts, and its Row and Column children name the button for each cell by
' position. Cells left unfilled, or named after unknown buttons, hold Nothing. The indexer also
' returns Nothing past the grid's size.
Imports System.Xml
Namespace Model
Public NotInheritable Class LauncherPage
    Public Shared Sub CreatePageData(ByVal pageList As List(Of LauncherPage), _
                                     ByVal pageTag As XmlNode, _
                                     ByVal buttons As Dictionary(Of String, LauncherButton))
        Dim page As LauncherPage = New LauncherPage(pageTag)
        Dim name As String
        Dim yy As Integer = 0
        Dim xx As Integer = 0

        For Each line As XmlNode In pageTag.SelectNodes("Row")
            xx = 0

            For Each column As XmlNode In line.SelectNodes("Column")
                name = column.InnerText.Trim()

                ' With X_cnt 3, a fourth Column in a row is ignored. An empty or unknown name
                ' still advances xx, which leaves a gap in the row.
                If buttons.ContainsKey(name) AndAlso xx < page.mXCount AndAlso yy < page.mYCount Then
                    page.mCell(xx, yy) = buttons(name)
                End If
                xx += 1
            Next
            yy += 1
        Next
        pageList.Add(page)
    End Sub
    Private Sub New(ByVal pageTag As XmlNode)
        With pageTag
            mName = .Attributes("Name").Value.Trim()
            mXCount = Integer.Parse(.Attributes("X_cnt").Value)
            ' Counts below 1 are raised to 1, so the grid always has at least one cell.
            If mXCount < 1 Then         mXCount = 1
            mYCount = Integer.Parse(.Attributes("Y_cnt").Value)
            If mYCount < 1 Then         mYCount = 1
            mTitle = .Attributes("Title").Value.Trim()
            ' VB array bounds are upper indexes, so mXCount - 1 gives mXCount columns.
            mCell = New LauncherButton(mXCount - 1, mYCount - 1) {}
        End With
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property
    Public ReadOnly Property ColumnCt() As Integer
        Get
            Return mXCount
        End Get
    End Property
    Public ReadOnly Property RowCt() As Integer
        Get
            Return mYCount
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Return mTitle
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal x As Integer, ByVal y As Integer) As LauncherButton
        Get
            ' Only the upper bounds are checked here, so callers must pass non-negative indexes.
            If x < mXCount AndAlso y < mYCount Then
                Return mCell(x, y)
            End If
            Return Nothing
        End Get
    End Property
    Private mName As String
    Private mTitle As String
    Private mXCount As Integer
    Private mYCount As Integer
    Private mCell(,) As LauncherButton
End Class
End Namespace
