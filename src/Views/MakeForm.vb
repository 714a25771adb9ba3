' Edits a grid of launcher buttons across numbered pages, then writes the button and page settings
' files, creates one desktop-profile shortcut per titled page and exits. OnLoad copies
' GlobalValues.Pages into the page-by-column-by-row array adjustMap and into pageTitle. The grid
' events choose the current cell, and the link control's edits are stored in adjustMap. The create
' button writes the button XML first and the setting XML second. It then builds shortcuts, relying
' on the setting step having blanked the titles of empty pages.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports Launcher7.Model

Namespace Views

    Public NotInheritable Class MakeForm

#Region "フォームローカルフィールド"
        ''' <summary>選択されているページ番号</summary>
        Private selectedPage As Integer
        ''' <summary>選択されているセル位置</summary>
        Private selectedX, selectedY As Integer
        ''' <summary>ページタイトル</summary>
        Private pageTitle As String()
        ''' <summary>ボタンマップ</summary>
        Private adjustMap As AdjustButton(,,)
#End Region

#Region "オーバーライドフォームメソッド"
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
            ' Index 0 to 10 gives 11 pages, and the button array is 11 pages by 21 columns by 21
            ' rows. Both arrays must exist before CreateAdjustMap fills them.
            ReDim pageTitle(0 To 10)
            ReDim adjustMap(0 To 10, 0 To 20, 0 To 20)
            ' 任意の設定変更用データよりボタン座標マップ作成
            CreateAdjustMap()
            selectedPage = 0
            ' Setting the text raises TextChanged, which writes the same title back into
            ' pageTitle(0).
            pageTitleText.Text = pageTitle(0)
        End Sub

#End Region

#Region "オーバーライドフォームメソッド用プライベートメソッド"

        Private Sub CreateAdjustMap()
            ' Pages are numbered from 0 in the order GlobalValues.Pages yields them, and that
            ' number is the first index of pageTitle and adjustMap.
            Dim j = 0
            For Each page As LauncherPage In GlobalValues.Pages
                CreateAdjustMap(j, page)
                j += 1
            Next

        End Sub

        ''' <summary>
        ''' Copies one page: its title, and a new AdjustButton for each non-empty cell, with the
        ''' same column and row as in the source page.
        ''' </summary>
        Private Sub CreateAdjustMap(ByVal pageIndex As Integer, ByVal pageData As LauncherPage)
            pageTitle(pageIndex) = pageData.Title
            For j = 0 To pageData.RowCt
                For i = 0 To pageData.ColumnCt
                    If pageData(i, j) Is Nothing Then
                        Continue For
                    End If
                    Dim b = New AdjustButton()
                    With pageData(i, j)
                        b.Name = .Name
                        b.Title = .Title
                        b.LinkPath = .LinkPath
                        b.Argument = .Argument
                        b.WorkPath = .WorkPath
                        b.IconPath = .IconPath
                    End With
                    ' The image is loaded here, so the grid can draw the copied button.
                    b.ReadImage()
                    adjustMap(pageIndex, i, j) = b
                Next
            Next
        End Sub

#End Region

#Region "イベント処理"

#Region "mainGridイベント"

        ''' <summary>
        ''' ドラッグアンドドロップでリンク作成
        ''' </summary>
        ''' <remarks>Dropイベントのmain</remarks>
        Private Sub mainGrid_DropFile(ByVal send As Object, ByVal drgevent As Windows.Forms.DragEventArgs, ByVal filePath As String, ByVal x As Integer, ByVal y As Integer) Handles mainGrid.DropFile

            ' Only the selection is recorded here; adjustMap gets a button at this cell only when
            ' ChangeTextEvent stores one.
            selectedX = x
            selectedY = y
            rightLinkCon.SetProperties(filePath)
            Me.Invalidate(True)
        End Sub

        Private Sub mainGrid_ClickGrid(ByVal send As Object, ByVal x As Integer, ByVal y As Integer) Handles mainGrid.ClickGrid
            selectedX = x
            selectedY = y
            ' The selection is recorded even when the click falls outside the array, so IsSelected
            ' still matches the clicked position while the link control is cleared.
            If x >= 0 AndAlso x < adjustMap.GetLength(1) AndAlso _
            y >= 0 AndAlso y < adjustMap.GetLength(2) AndAlso _
            (adjustMap(selectedPage, selectedX, selectedY) IsNot Nothing) Then
                rightLinkCon.SetProperties(adjustMap(selectedPage, selectedX, selectedY))
            Else
                rightLinkCon.ClearProperties()
            End If
        End Sub

        Private Sub mainGrid_DeleteLink(ByVal send As Object, ByVal x As Integer, ByVal y As Integer) Handles mainGrid.DeleteLink

            ' Uses the event's cell rather than selectedX and selectedY, and leaves the selection
            ' unchanged.
            adjustMap(selectedPage, x, y) = Nothing
            rightLinkCon.ClearProperties()
        End Sub

#End Region

#Region "rightLinkConイベント"

        Private Sub rightLinkCon_ChangeTextEvent(ByVal sender As LinkControl) Handles rightLinkCon.ChangeTextEvent

            ' A cell is filled lazily: the first edit on an empty selected cell creates its
            ' button, and later edits overwrite every field and reload the image.
            If adjustMap(selectedPage, selectedX, selectedY) Is Nothing Then
                adjustMap(selectedPage, selectedX, selectedY) = New AdjustButton
            End If
            With adjustMap(selectedPage, selectedX, selectedY)
                .Name = sender.LinkName
                .Title = sender.Title
                .Argument = sender.Argument
                .WorkPath = sender.WorkPath
                .LinkPath = sender.LinkPath
                .IconPath = sender.IconPath
                .ReadImage()
            End With
            mainGrid.Invalidate()
        End Sub
#End Region

#Region "pageChoiceイベント"
        Private Sub pageChoice_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pageChoice.SelectedValueChanged

            ' The arrays are allocated in OnLoad, so a page change raised before that is ignored.
            If pageTitle IsNot Nothing Then
                ' The choices are "0" to "9", so selectedPage stays within 0 to 9 and index 10 of
                ' the arrays is never selected.
                selectedPage = Integer.Parse(Me.pageChoice.Text)
                pageTitleText.Text = pageTitle(selectedPage)
                rightLinkCon.ClearProperties()
                Me.Invalidate(True)
                ' Mono passes Invalidate(True) on to the panels only, not to the grid inside.
                mainGrid.Invalidate()
            End If
        End Sub
#End Region

#Region "pageTitleイベント"

        Private Sub pageTitleText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pageTitleText.TextChanged

            ' Every keystroke updates the title of the page shown; a blank title later means no
            ' shortcut for that page.
            pageTitle(selectedPage) = pageTitleText.Text
        End Sub

#End Region

#Region "btnCreate"
        Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
            Dim userProfile As String
            Dim buttonList As New SortedList(Of String, AdjustButton)
            ' For Each walks the 3-D array with the last index changing fastest, so buttons are
            ' met page by page. When two cells share a Name, only the first one met is kept. The
            ' SortedList orders the output by Name.
            For Each button As AdjustButton In adjustMap
                If button Is Nothing Then
                    Continue For
                ElseIf buttonList.ContainsKey(button.Name) Then
                    Continue For
                End If
                buttonList.Add(button.Name, button)
            Next
            CreateButtonList(buttonList)
            ' This must follow the button list and precede the shortcut loop, because it clears
            ' the titles of pages without buttons, which makes the loop skip them.
            CreateSettingFile()
            ' One shell link object is reused for every page. Each Save writes its current path,
            ' arguments and working directory.
            Dim shellLink As New ShellLinkObject
            Dim persistFile As IPersistFile = CType(shellLink, IPersistFile)
            userProfile = Environment.GetEnvironmentVariable("USERPROFILE")
            Try
                For i As Integer = 0 To 9
                    If pageTitle(i) = "" Then
                        Continue For
                    End If
                    Dim link As IShellLink = CType(shellLink, IShellLink)
                    link.SetPath(Environment.CurrentDirectory & "\bin\7Launcher.exe")
                    ' The page number is the only argument, so the launcher knows which page to
                    ' open, for example page 3 gets argument "3".
                    link.SetArguments(i.ToString())
                    link.SetWorkingDirectory(Environment.CurrentDirectory & "\bin")
                    ' The shortcut file is named after the page title and saved directly in the
                    ' user profile folder.
                    persistFile.Save(userProfile & "\" & pageTitle(i) & ".lnk", False)
                Next
            Catch ex As Exception
                ' A shortcut that cannot be saved, such as one whose title is no file name, is
                ' reported, and the form stays open.
                MessageBox.Show(ex.Message)
                Return
            Finally
                Marshal.ReleaseComObject(persistFile)
                Marshal.ReleaseComObject(shellLink)
            End Try
            Process.Start("explorer", userProfile)
            Application.Exit()
        End Sub
        ''' <summary>指定されたXMLデータの作成</summary>
        Private Sub CreateButtonList(ByVal buttonList As SortedList(Of String, AdjustButton))
            Dim xmlDefinition = New System.Xml.XmlDocument
            With xmlDefinition
                .AppendChild(.CreateXmlDeclaration("1.0", "UTF-8", ""))
                .AppendChild(.CreateElement("Buttons"))
            End With
            For Each button As AdjustButton In buttonList.Values
                Dim buttonElement = xmlDefinition.CreateElement("Button")
                With buttonElement
                    .SetAttribute("Name", button.Name)
                    .SetAttribute("Title", button.Title)
                End With
                Dim element = xmlDefinition.CreateElement("LinkTarget")
                If button.LinkPath <> "" Then
                    element.AppendChild(xmlDefinition.CreateTextNode(button.LinkPath))
                End If
                buttonElement.AppendChild(element)
                element = xmlDefinition.CreateElement("Argument")
                If button.Argument <> "" Then
                    element.AppendChild(xmlDefinition.CreateTextNode(button.Argument))
                End If
                buttonElement.AppendChild(element)
                element = xmlDefinition.CreateElement("WorkPath")
                If button.WorkPath <> "" Then
                    element.AppendChild(xmlDefinition.CreateTextNode(button.WorkPath))
                End If
                buttonElement.AppendChild(element)
                element = xmlDefinition.CreateElement("IconTarget")
                If button.IconPath <> "" Then
                    element.AppendChild(xmlDefinition.CreateTextNode(button.IconPath))
                End If
                buttonElement.AppendChild(element)
                element = xmlDefinition.CreateElement("Privilege")
                buttonElement.AppendChild(element)
                xmlDefinition.SelectSingleNode("/Buttons").AppendChild(buttonElement)
            Next
            ' The file goes to the settings folder under the fixed button file name and replaces
            ' any earlier file.
            xmlDefinition.Save(GlobalValues.AppSetting.FullName & "\" & GlobalValues.BUTTON_FILE)
        End Sub
        Private Sub CreateSettingFile()

            Dim xmlDefinition = New System.Xml.XmlDocument
            With xmlDefinition
                .AppendChild(.CreateXmlDeclaration("1.0", "UTF-8", ""))
                .AppendChild(.CreateElement("Setting"))
            End With
            ' Button size 64 and icon size 48 are written as fixed values and are not taken from
            ' any user input.
            With xmlDefinition.SelectSingleNode("/Setting")
                Dim element = xmlDefinition.CreateElement("ButtonSize")
                element.AppendChild(xmlDefinition.CreateTextNode("64"))
                .AppendChild(element)
                element = xmlDefinition.CreateElement("IconSize")
                element.AppendChild(xmlDefinition.CreateTextNode("48"))
                .AppendChild(element)
            End With
            ' Only pages 0 to 9 are written, matching the page choices; index 10 is never saved.
            For i = 0 To 9
                Dim x_max, y_max As Integer
                x_max = 0 : y_max = 0
                ' Both loops count from the array length down to 1, so k and j are 1-based counts.
                ' Each page's size is the furthest occupied column and the furthest occupied row,
                ' found separately. For example, buttons at column 2 row 0 and column 0 row 3 give
                ' x_max 3 and y_max 4.
                For j = adjustMap.GetLength(2) To 1 Step -1
                    For k = adjustMap.GetLength(1) To 1 Step -1
                        If adjustMap(i, k - 1, j - 1) IsNot Nothing Then
                            If x_max < k Then
                                x_max = k
                            End If
                            If y_max < j Then
                                y_max = j
                            End If
                        End If
                    Next
                Next
                ' A page with no buttons has its title cleared and gets no Page element. The title
                ' is cleared before the shortcut loop reads it.
                If x_max = 0 OrElse y_max = 0 Then
                    pageTitle(i) = String.Empty
                    Continue For
                End If
                Dim pageElement = xmlDefinition.CreateElement("Page")
                With pageElement
                    .SetAttribute("Name", CStr(i))
                    .SetAttribute("X_cnt", CStr(x_max))
                    .SetAttribute("Y_cnt", CStr(y_max))
                    .SetAttribute("Title", pageTitle(i))
                End With
                ' Rows follow the second index of the 3-D array (y) and columns the first (x). A
                ' Column holds the button's Name, which refers to the Name in the button file. A
                ' Column stays empty when the cell has no button or the button has no name.
                For j = 0 To y_max - 1
                    Dim rowElement = xmlDefinition.CreateElement("Row")
                    For k = 0 To x_max - 1
                        Dim columnElement = xmlDefinition.CreateElement("Column")
                        If adjustMap(i, k, j) IsNot Nothing AndAlso adjustMap(i, k, j).Name <> "" Then
                            columnElement.AppendChild(xmlDefinition.CreateTextNode(adjustMap(i, k, j).Name))
                        End If
                        rowElement.AppendChild(columnElement)
                    Next
                    pageElement.AppendChild(rowElement)
                Next
                xmlDefinition.SelectSingleNode("/Setting").AppendChild(pageElement)
            Next
            xmlDefinition.Save(GlobalValues.AppSetting.FullName & "\" & GlobalValues.SETTING_FILE)
        End Sub

#End Region

#End Region

#Region "プロパティ"
        ''' <summary>
        ''' The grid reads the current page through this indexer and gets Nothing for an empty cell.
        ''' </summary>
        Default Public ReadOnly Property AdjustButtonCell(ByVal x As Integer, ByVal y As Integer) As AdjustButton
            Get
                Return adjustMap(selectedPage, x, y)
            End Get
        End Property

        Public ReadOnly Property IsSelected(ByVal x As Integer, ByVal y As Integer) As Boolean
            Get
                ' Only the column and row are compared, so after a page change the same position
                ' is still reported as selected.
                Return x = selectedX AndAlso y = selectedY
            End Get
        End Property
#End Region

    End Class

End Namespace
