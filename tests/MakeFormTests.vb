Imports Launcher7.Model
Imports Launcher7.Views

''' <summary>
''' xUnit builds a new instance for each test, so each test gets its own profile and form, and
''' Dispose cleans them up.
''' </summary>
Public Class MakeFormTests
    Implements IDisposable

    Private ReadOnly profile As New TestProfile()
    Private form As MakeForm
    Private grid As GridFrame

    ''' <summary>
    ''' The setup form on settings whose page 0, "Tools", holds a button with a red PNG icon at
    ''' (0,0) and a program at (1,0).
    ''' </summary>
    Private Sub OpenTools()
        profile.Start(<Buttons>
                          <%= TestProfile.Button("red", "/bin/sh", profile.PngIcon(Color.Red)) %>
                          <%= TestProfile.Button("sh", "/bin/sh", "/bin/sh", "-c true") %>
                      </Buttons>,
                      TestProfile.Setting(
                          <Page Name="0" X_cnt="2" Y_cnt="1" Title="Tools">
                              <Row><Column>red</Column><Column>sh</Column></Row>
                          </Page>))
        OpenForm()
    End Sub

    Private Sub OpenForm()
        form = New MakeForm()
        form.Show()
        Application.DoEvents()
        ' Controls.Find searches the whole control tree, so the grid is found by its name wherever
        ' it is nested.
        grid = TestProfile.Find(Of GridFrame)(form, "mainGrid")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        profile.Dispose()
    End Sub

    Private Sub ClickCell(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' Aims 20 pixels inside the cell's corner: cell (3, 2) becomes the point (212, 148).
        TestProfile.Raise(grid, "OnMouseClick", New MouseEventArgs(button, 1, x * 64 + 20, y * 64 + 20, 0))
    End Sub

    Private Function Field(ByVal name As String) As TextBox
        Return TestProfile.Find(Of TextBox)(form, name)
    End Function

    Private Function Fields() As String()
        ' The box order follows the button's fields: Name, Title, LinkPath, Argument, WorkPath,
        ' IconPath.
        Return {"nameText", "titleText", "linkText", "argumentText", "workPathText", "iconPathText"} _
            .Select(Function(name) Field(name).Text).ToArray()
    End Function

    <Fact>
    Public Sub GridShowsThePageIconsAtTheirCellsAndTheTitle()
        OpenTools()
        Assert.Equal("Tools", TestProfile.Find(Of TextBox)(form, "pageTitleText").Text)
        Using shot As Bitmap = TestProfile.Snapshot(grid)
            ' Column 2 holds no button, so its centre gives the colour of an empty cell. The red
            ' icon fills the centre of (0, 0), the shell icon differs from empty at (1, 0), and
            ' row 1 stays empty.
            Dim empty As Color = shot.GetPixel(2 * 64 + 32, 32)
            Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(32, 32).ToArgb())
            Assert.NotEqual(empty, shot.GetPixel(64 + 32, 32))
            Assert.Equal(empty, shot.GetPixel(64 + 32, 64 + 32))
        End Using
    End Sub

    <Fact>
    Public Sub ClickingCellsShowsOrClearsTheFieldsAndTypingChangesTheButton()
        OpenTools()
        ClickCell(MouseButtons.Left, 1, 0)
        ' "sh title" comes from TestProfile.Button, and the icon path falls back to its default of
        ' /bin/sh.
        Assert.Equal({"sh", "sh title", "/bin/sh", "-c true", "", "/bin/sh"}, Fields())
        Assert.True(form.IsSelected(1, 0))

        Field("titleText").Text = "Shell"
        ' Typing into a field changes the button straight away, with no save step.
        Assert.Equal("Shell", form(1, 0).Title)

        ' Cell (3, 2) lies outside the page's 2 by 1 buttons but inside the map, so the fields are
        ' cleared and no button is made.
        ClickCell(MouseButtons.Left, 3, 2)
        Assert.All(Fields(), Sub(text) Assert.Equal("", text))
        Assert.Null(form(3, 2))
    End Sub

    <Fact>
    Public Sub DroppingAProgramOrShortcutFillsTheCell()
        OpenTools()
        Dim program As String = Path.Combine(profile.Folder, "Notepad.exe")
        Dim shortcut As String = Path.Combine(profile.Folder, "Game.lnk")
        ' Copying /bin/true gives a real executable under a .exe name.
        File.Copy("/bin/true", program)
        File.WriteAllText(shortcut, "game")

        Drop(program, 2, 0)
        ' Name and title both come from the file name without its extension, the working path from
        ' its folder, and the icon from the program itself.
        Assert.Equal({"Notepad", "Notepad", program, "", profile.Folder, program}, Fields())
        Assert.Equal(program, form(2, 0).LinkPath)
        Using shot As Bitmap = TestProfile.Snapshot(grid)
            ' The filled cell (2, 0) must now paint differently from the empty cell (3, 0).
            Assert.NotEqual(shot.GetPixel(3 * 64 + 32, 32), shot.GetPixel(2 * 64 + 32, 32))
        End Using

        ' Only .exe and .lnk fill a cell; a name shorter than those is no error.
        For Each other As String In {"notes.txt", "ab"}
            File.WriteAllText(Path.Combine(profile.Folder, other), "")
            Drop(Path.Combine(profile.Folder, other), 3, 0)
            Assert.Null(form(3, 0))
        Next

        Drop(shortcut, 0, 1)
        ' A dropped shortcut is copied into the launcher's link folder, and the button points at
        ' that copy, not at the original.
        Dim copy As String = GlobalValues.AppLinks.FullName & "\Game.lnk"
        Assert.Equal("game", File.ReadAllText(copy))
        Assert.Equal("Game", form(0, 1).Name)
        Assert.Equal(copy, form(0, 1).LinkPath)

        ' The copy, dropped again from the link folder, stays.
        Drop(Path.Combine(profile.Folder, ".7Launcher", "link", "Game.lnk"), 1, 1)
        Assert.Equal("game", File.ReadAllText(copy))
        Assert.Equal(copy, form(1, 1).LinkPath)
    End Sub

    Private Sub Drop(ByVal file As String, ByVal x As Integer, ByVal y As Integer)
        ' The point is given in screen coordinates because the grid maps drop points back with
        ' PointToClient.
        Dim screen As Point = grid.PointToScreen(New Point(x * 64 + 20, y * 64 + 20))
        TestProfile.Raise(grid, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}),
                                                                 0, screen.X, screen.Y, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    <Fact>
    Public Sub RightClickRemovesTheButton()
        OpenTools()
        ' A right click removes only the clicked cell's button, so (0, 0) keeps its button.
        ClickCell(MouseButtons.Right, 1, 0)
        Assert.Null(form(1, 0))
        Assert.NotNull(form(0, 0))
    End Sub

    <Fact>
    Public Sub ChoosingAPageShowsItsButtonsAndTitle()
        OpenTools()
        Dim choice As ComboBox = TestProfile.Find(Of ComboBox)(form, "pageChoice")
        Dim title As TextBox = TestProfile.Find(Of TextBox)(form, "pageTitleText")
        ' Page 1 has no settings, so both its title and its cells come up empty; choosing page 0
        ' again restores them.
        choice.SelectedIndex = 1
        Assert.Equal("", title.Text)
        Assert.Null(form(0, 0))
        choice.SelectedIndex = 0
        Assert.Equal("Tools", title.Text)
        Assert.Equal("red", form(0, 0).Name)
    End Sub

    ''' <summary>Makes a button at a cell of the selected page, as typing its fields does.</summary>
    Private Sub Type(ByVal x As Integer, ByVal y As Integer, ByVal name As String)
        ' Clicking first selects the cell; setting the link and then the name makes the button
        ' there.
        ClickCell(MouseButtons.Left, x, y)
        Field("linkText").Text = "/bin/sh"
        Field("nameText").Text = name
    End Sub

    Private Sub ChoosePage(ByVal index As Integer, ByVal title As String)
        TestProfile.Find(Of ComboBox)(form, "pageChoice").SelectedIndex = index
        TestProfile.Find(Of TextBox)(form, "pageTitleText").Text = title
    End Sub

    <Fact>
    Public Sub ExportWritesButtonsPagesAndShortcutsThenCloses()
        ' No user files are given, so the default settings, with no pages, are in force.
        profile.Start()
        OpenForm()
        ChoosePage(0, "Tools")
        Type(0, 0, "b")
        Type(2, 1, "a")
        ChoosePage(1, "Empty")
        ChoosePage(3, "Games")
        Type(0, 0, "c")
        ' A title that is no file name is reported, and the form stays open.
        ChoosePage(3, "A/B")
        ' "A/B" is not a valid file name, so the error box is answered and the form must stay
        ' open.
        TestProfile.Answer(True)
        TestProfile.Find(Of Button)(form, "btnCreate").PerformClick()
        Assert.Contains(form, Application.OpenForms.Cast(Of Form))
        ChoosePage(3, "Games")
        TestProfile.Find(Of Button)(form, "btnCreate").PerformClick()

        ' The buttons come out ordered by name, whatever their pages and cells.
        Assert.Equal({"a", "b", "c"}, XElement.Load(profile.SettingFile("LauncherButton.xml")).Elements("Button").Select(Function(b) b.@Name))
        Dim pages = XElement.Load(profile.SettingFile("LauncherSetting.xml")).Elements("Page")
        ' Page 0 has buttons at (0, 0) and (2, 1), so its size is 3 by 2, one more than the
        ' highest index. The empty page 1 is left out.
        Assert.Equal({"0 3 2 Tools", "3 1 1 Games"}, pages.Select(Function(p) String.Join(" ", p.@Name, p.@X_cnt, p.@Y_cnt, p.@Title)))
        Dim bin As String = TestProfile.ProgramFolder & "/bin"
        ' Each shortcut is read as three lines: the launcher, the page name as its argument, and
        ' the launcher's folder.
        Assert.Equal({bin & "/7Launcher.exe", "0", bin}, File.ReadAllLines(Path.Combine(profile.Folder, "Tools.lnk")))
        Assert.Equal({bin & "/7Launcher.exe", "3", bin}, File.ReadAllLines(Path.Combine(profile.Folder, "Games.lnk")))
        Assert.False(File.Exists(Path.Combine(profile.Folder, "Empty.lnk")))
        Assert.DoesNotContain(form, Application.OpenForms.Cast(Of Form))

        ' The launcher started with argument 0 finds the page.
        profile.Start()
        Assert.Equal("b", GlobalValues.Page("0")(0, 0).Name)
        Assert.Equal("a", GlobalValues.Page("0")(2, 1).Name)
    End Sub

    <Fact>
    Public Sub BrowseButtonsFillTheirFieldsAndCancelKeepsThem()
        OpenTools()
        ClickCell(MouseButtons.Left, 1, 0)
        Dim icon As String = profile.PngIcon(Color.Blue)
        ' The launcher itself: Mono's file dialog can fail to paint a folder as big as /bin.
        Dim program As String = TestProfile.ProgramFolder & "/bin/7Launcher.exe"
        ' The dialog is modal, so its answer must be queued before the click that opens it.
        TestProfile.Answer(True, program)
        TestProfile.Find(Of Button)(form, "btnLink").PerformClick()
        ' In the folder dialog, the text selects the tree node with that name.
        TestProfile.Answer(True, "Personal")
        TestProfile.Find(Of Button)(form, "btnWorkPath").PerformClick()
        TestProfile.Answer(True, icon)
        TestProfile.Find(Of Button)(form, "btnIconPath").PerformClick()
        Assert.Equal({program, Environment.GetFolderPath(Environment.SpecialFolder.Personal), icon},
                     {form(1, 0).LinkPath, form(1, 0).WorkPath, form(1, 0).IconPath})
        Using shot As Bitmap = TestProfile.Snapshot(grid)
            ' The new blue icon shows in the cell at once.
            Assert.Equal(Color.Blue.ToArgb(), shot.GetPixel(64 + 32, 32).ToArgb())
        End Using

        ' Cancelling each dialog must leave its field as it was.
        For Each browse As String In {"btnLink", "btnWorkPath", "btnIconPath"}
            TestProfile.Answer(False)
            TestProfile.Find(Of Button)(form, browse).PerformClick()
        Next
        Assert.Equal({program, Environment.GetFolderPath(Environment.SpecialFolder.Personal), icon},
                     {Field("linkText").Text, Field("workPathText").Text, Field("iconPathText").Text})
    End Sub
End Class
