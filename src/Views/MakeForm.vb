Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports Launcher7.Model

Namespace Views

    ''' <summary>
    ''' Editor form that keeps up to ten launcher pages in memory as a grid of buttons, then writes
    ''' the button list, the page layouts and one shortcut per titled page.
    ''' </summary>
    Public NotInheritable Class MakeForm

#Region "フォームローカルフィールド"
        ''' <summary>選択されているページ番号</summary>
        Private sltIdx As Integer
        ''' <summary>選択されているセル位置</summary>
        Private sltX, sltY As Integer
        ''' <summary>ページタイトル</summary>
        Private pageTitle As String()
        ''' <summary>ボタンマップ</summary>
        Private adjustMap As AdjustButton(,,)
#End Region

#Region "オーバーライドフォームメソッド"
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
            ' Both arrays must exist before CreateAdjustMap runs; pages are indexed from 0, so
            ' more than eleven loaded pages, or a row or column index above 20, would fall outside
            ' them.
            ReDim pageTitle(0 To 10)
            ReDim adjustMap(0 To 10, 0 To 20, 0 To 20)
            ' 任意の設定変更用データよりボタン座標マップ作成
            CreateAdjustMap()
            sltIdx = 0
            pageTitleText.Text = pageTitle(0)
        End Sub

#End Region

#Region "オーバーライドフォームメソッド用プライベートメソッド"

        Private Sub CreateAdjustMap()
            Dim j = 0
            For Each page As LauncherPage In GlobalValues.Pages
                CreateAdjustMap(j, page)
                j += 1
            Next

        End Sub

        Private Sub CreateAdjustMap(ByVal pageIndex As Integer, ByVal pageData As LauncherPage)
            pageTitle(pageIndex) = pageData.Title
            ' RowCt and ColumnCt are used as the last index, not as a count, so both bounds are
            ' inclusive.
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
                    b.ReadImage()
                    ' The map is indexed as (page, column, row), matching pageData(i, j) with i as
                    ' the column.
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

            sltX = x
            sltY = y
            rightLinkCon.SetProperties(filePath)
            Me.Invalidate(True)
        End Sub

        Private Sub mainGrid_ClickGrid(ByVal send As Object, ByVal x As Integer, ByVal y As Integer) Handles mainGrid.ClickGrid
            sltX = x
            sltY = y
            ' The selection is stored even when the click falls outside the map; an empty or
            ' outside cell only clears the editor.
            If x >= 0 AndAlso x < adjustMap.GetLength(1) AndAlso _
            y >= 0 AndAlso y < adjustMap.GetLength(2) AndAlso _
            (adjustMap(sltIdx, sltX, sltY) IsNot Nothing) Then
                rightLinkCon.SetProperties(adjustMap(sltIdx, sltX, sltY))
            Else
                rightLinkCon.SetProperties()
            End If
        End Sub

        Private Sub mainGrid_DeleteLink(ByVal send As Object, ByVal x As Integer, ByVal y As Integer) Handles mainGrid.DeleteLink

            ' Deletes at the given cell, which need not be the selected one; the selection itself
            ' is left as it was.
            adjustMap(sltIdx, x, y) = Nothing
            rightLinkCon.SetProperties()
        End Sub

#End Region

#Region "rightLinkConイベント"

        Private Sub rightLinkCon_ChangeTextEvent(ByVal sender As LinkControl) Handles rightLinkCon.ChangeTextEvent

            ' An empty cell gets a button on its first edit, and every later edit overwrites all
            ' six fields and reloads the image.
            If adjustMap(sltIdx, sltX, sltY) Is Nothing Then
                adjustMap(sltIdx, sltX, sltY) = New AdjustButton
            End If
            With adjustMap(sltIdx, sltX, sltY)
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

            ' pageTitle stays Nothing until OnLoad, so changes raised while the form is still
            ' being built are ignored.
            If pageTitle IsNot Nothing Then
                ' The choices are "0" to "9", so sltIdx stays within 0 to 9 and index 10 of the
                ' arrays is never selected.
                sltIdx = Integer.Parse(Me.pageChoice.Text)
                pageTitleText.Text = pageTitle(sltIdx)
                rightLinkCon.SetProperties()
                Me.Invalidate(True)
                ' Mono passes Invalidate(True) on to the panels only, not to the grid inside.
                mainGrid.Invalidate()
            End If
        End Sub
#End Region

#Region "pageTitleイベント"

        Private Sub pageTitleText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pageTitleText.TextChanged

            pageTitle(sltIdx) = pageTitleText.Text
        End Sub

#End Region

#Region "btnCreate"
        Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
            Dim usrProf As String
            Dim iconList As New SortedList(Of String, AdjustButton)
            ' The 3D array is walked page by page, so when two buttons share a Name the one on the
            ' lowest page and cell is kept.
            For Each button As AdjustButton In adjustMap
                If button Is Nothing Then
                    Continue For
                ElseIf iconList.ContainsKey(button.Name) = True Then
                    Continue For
                End If
                iconList.Add(button.Name, button)
            Next
            CreateButtonList(iconList)
            ' Must run before the shortcut loop: it clears the titles of pages with no buttons,
            ' which the loop then skips.
            CreateSettingPrm()
            ' One shell link object is reused for every page; each Save writes its current path
            ' and arguments.
            Dim lnkObj As New ShellLinkObject
            Dim perFil As IPersistFile = CType(lnkObj, IPersistFile)
            usrProf = Environment.GetEnvironmentVariable("USERPROFILE")
            Try
                For i As Integer = 0 To 9
                    If pageTitle(i) = "" Then
                        Continue For
                    End If
                    Dim isLink As IShellLink = CType(lnkObj, IShellLink)
                    isLink.SetPath(Environment.CurrentDirectory & "\bin\7Launcher.exe")
                    ' The page index is passed to the launcher as its only argument.
                    isLink.SetArguments(i.ToString())
                    isLink.SetWorkingDirectory(Environment.CurrentDirectory & "\bin")
                    isLink = Nothing
                    With CType(lnkObj, IPersistFile)
                        ' The shortcut is named after the page title, so two pages with the same
                        ' title write the same file and the later page wins.
                        .Save(usrProf & "\" & pageTitle(i) & ".lnk", False)
                    End With
                Next
            Catch ex As Exception
                ' A shortcut that cannot be saved, such as one whose title is no file name, is
                ' reported, and the form stays open.
                MessageBox.Show(ex.Message)
                Return
            Finally
                Marshal.ReleaseComObject(perFil)
                Marshal.ReleaseComObject(lnkObj)
            End Try
            Process.Start("explorer", usrProf)
            Application.Exit()
        End Sub
        ''' <summary>指定されたXMLデータの作成</summary>
        Private Sub CreateButtonList(ByVal iconList As SortedList(Of String, AdjustButton))
            Dim xmlDefinition = New System.Xml.XmlDocument
            With xmlDefinition
                .AppendChild(.CreateXmlDeclaration("1.0", "UTF-8", ""))
                .AppendChild(.CreateElement("Buttons"))
            End With
            For Each button As AdjustButton In iconList.Values
                Dim butElm = xmlDefinition.CreateElement("Button")
                With butElm
                    .SetAttribute("Name", button.Name)
                    .SetAttribute("Title", button.Title)
                End With
                Dim elemt = xmlDefinition.CreateElement("LinkTarget")
                ' Empty fields still get an empty element, so every Button has the same five
                ' children in the same order.
                If button.LinkPath <> "" Then
                    elemt.AppendChild(xmlDefinition.CreateTextNode(button.LinkPath))
                End If
                butElm.AppendChild(elemt)
                elemt = xmlDefinition.CreateElement("Argument")
                If button.Argument <> "" Then
                    elemt.AppendChild(xmlDefinition.CreateTextNode(button.Argument))
                End If
                butElm.AppendChild(elemt)
                elemt = xmlDefinition.CreateElement("WorkPath")
                If button.WorkPath <> "" Then
                    elemt.AppendChild(xmlDefinition.CreateTextNode(button.WorkPath))
                End If
                butElm.AppendChild(elemt)
                elemt = xmlDefinition.CreateElement("IconTarget")
                If button.IconPath <> "" Then
                    elemt.AppendChild(xmlDefinition.CreateTextNode(button.IconPath))
                End If
                butElm.AppendChild(elemt)
                elemt = xmlDefinition.CreateElement("Privilege")
                butElm.AppendChild(elemt)
                xmlDefinition.SelectSingleNode("/Buttons").AppendChild(butElm)
            Next
            xmlDefinition.Save(GlobalValues.AppSetting.FullName & "\LauncherButton.xml")
            Return
        End Sub
        Private Sub CreateSettingPrm()

            Dim xmlDefinition = New System.Xml.XmlDocument
            With xmlDefinition
                .AppendChild(.CreateXmlDeclaration("1.0", "UTF-8", ""))
                .AppendChild(.CreateElement("Setting"))
            End With
            With xmlDefinition.SelectSingleNode("/Setting")
                Dim elemt = xmlDefinition.CreateElement("ButtonSize")
                elemt.AppendChild(xmlDefinition.CreateTextNode("64"))
                .AppendChild(elemt)
                elemt = xmlDefinition.CreateElement("IconSize")
                elemt.AppendChild(xmlDefinition.CreateTextNode("48"))
                .AppendChild(elemt)
            End With
            For i = 0 To 9
                Dim x_max, y_max As Integer
                x_max = 0 : y_max = 0
                ' Loop variables are one-based, so a result of 0 means the page has no buttons.
                ' For buttons at (0,0) and (2,1), X_cnt is 3 and Y_cnt is 2.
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
                For j = 0 To y_max - 1
                    Dim rowElemt = xmlDefinition.CreateElement("Row")
                    ' Every cell up to the extent is written; gaps, and buttons with an empty
                    ' Name, become empty Column elements.
                    For k = 0 To x_max - 1
                        Dim columnElmt = xmlDefinition.CreateElement("Column")
                        If adjustMap(i, k, j) IsNot Nothing AndAlso adjustMap(i, k, j).Name <> "" Then
                            columnElmt.AppendChild(xmlDefinition.CreateTextNode(adjustMap(i, k, j).Name))
                        End If
                        rowElemt.AppendChild(columnElmt)
                    Next
                    pageElement.AppendChild(rowElemt)
                Next
                xmlDefinition.SelectSingleNode("/Setting").AppendChild(pageElement)
            Next
            xmlDefinition.Save(GlobalValues.AppSetting.FullName & "\LauncherSetting.xml")
        End Sub

#End Region

#End Region

#Region "プロパティ"
        Default Public ReadOnly Property AdjustButtonCell(ByVal x As Integer, ByVal y As Integer) As AdjustButton
            Get
                ' Reads only the current page and does no bounds check.
                Return adjustMap(sltIdx, x, y)
            End Get
        End Property

        Public ReadOnly Property IsSelect(ByVal x, ByVal y) As Boolean
            Get
                ' True only when both coordinates match the selected cell.
                Return If(x <> sltX OrElse y <> sltY, False, True)
            End Get
        End Property
#End Region

    End Class

End Namespace
