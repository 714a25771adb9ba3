Imports Launcher7.Model

''' <summary>
''' Checks the startup steps: folders and default files, the reading of buttons into page cells, and
''' the errors for bad input.
''' </summary>
Public Class StartupTests
    <Fact>
    Public Sub StartupMakesFoldersCopiesDefaultsAndReadsButtonsIntoCells()
        Using profile As New TestProfile()
            ' With no user files, the defaults are copied from data/ unchanged, and they hold no
            ' pages.
            profile.Start()
            For Each folder As String In {".7Launcher", ".7Launcher/link", ".7Launcher/setting"}
                Assert.True(Directory.Exists(Path.Combine(profile.Folder, folder)), folder)
            Next
            Assert.Equal(File.ReadAllText("data/LauncherSetting.xml"), File.ReadAllText(profile.SettingFile("LauncherSetting.xml")))
            Assert.Equal(File.ReadAllText("data/LauncherButton.xml"), File.ReadAllText(profile.SettingFile("LauncherButton.xml")))
            Assert.Equal(64, GlobalValues.ButtonSize)
            Assert.Equal(48, GlobalValues.IconSize)
            Assert.Empty(GlobalValues.Pages)

            ' This second start overwrites the setting files with the given ones before reading
            ' them.
            profile.Start(<Buttons><%= TestProfile.Button("sh", "/bin/sh") %><%= TestProfile.Button("ls", "/bin/ls") %></Buttons>,
                          TestProfile.Setting(
                              <Page Name="0" X_cnt="3" Y_cnt="2" Title="Tools">
                                  <Row><Column>sh</Column></Row>
                                  <Row><Column/><Column/><Column>ls</Column></Row>
                              </Page>))
            ' The empty Column elements keep their places, so "ls", third in row 1, lands at (2,
            ' 1), and (1, 1) stays empty.
            Dim page As LauncherPage = GlobalValues.Page("0")
            Assert.Equal("Tools", page.Title)
            Assert.Equal("sh", page(0, 0).Name)
            Assert.Equal("ls", page(2, 1).Name)
            Assert.Null(page(1, 1))
        End Using
    End Sub

    <Fact>
    Public Sub AnUnknownPageIsReportedAndStopsTheStart()
        Using profile As New TestProfile()
            ' The startup handler runs as it would from the program's bin folder.
            Environment.CurrentDirectory = Path.Combine(TestProfile.ProgramFolder, "bin")
            Dim app As New Launcher7.My.MyApplication()
            Dim args As New Microsoft.VisualBasic.ApplicationServices.StartupEventArgs(
                New System.Collections.ObjectModel.ReadOnlyCollection(Of String)({"9"}))
            TestProfile.Answer(True)
            ' The startup handler is private, so it is invoked through reflection, with the
            ' application as the sender.
            GetType(Launcher7.My.MyApplication).GetMethod("MyApplication_Startup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
                .Invoke(app, {app, args})
            ' Setting Cancel is what stops the application from going on.
            Assert.True(args.Cancel)
        End Using
    End Sub

    <Fact>
    Public Sub StartupKeepsTheUsersSettings()
        Using profile As New TestProfile()
            ' Writes the user's own page 5, then starts again with no files given; the user's
            ' setting must not be replaced by the defaults.
            profile.Start(<Buttons/>, TestProfile.Setting(<Page Name="5" X_cnt="1" Y_cnt="1" Title="Mine"/>))
            profile.Start()
            Assert.Equal("Mine", GlobalValues.Page("5").Title)
        End Using
    End Sub

    <Fact>
    Public Sub ButtonsWhoseIconIsMissingAreDroppedAndUnknownNamesLeaveGaps()
        Using profile As New TestProfile()
            ' The button "gone" has a missing icon and is dropped; "sh" has a missing program but
            ' is kept.
            profile.Start(<Buttons>
                              <%= TestProfile.Button("gone", "/bin/sh", "/no/such/icon.png") %>
                              <%= TestProfile.Button("sh", "/no/such/program") %>
                          </Buttons>,
                          TestProfile.Setting(
                              <Page Name="0" X_cnt="0" Y_cnt="1" Title="T">
                                  <Row><Column>gone</Column><Column>sh</Column></Row>
                              </Page>,
                              <Page Name="1" X_cnt="3" Y_cnt="1" Title="U">
                                  <Row><Column>nobody</Column><Column>sh</Column></Row>
                              </Page>))
            ' X_cnt 0 is clamped to one column, and the cell of the dropped button stays empty.
            Assert.Equal(1, GlobalValues.Page("0").ColumnCt)
            ' On page 1, the unknown name "nobody" leaves (0, 0) empty, and "sh" still sits at (1,
            ' 0).
            Assert.Null(GlobalValues.Page("0")(0, 0))
            Assert.Null(GlobalValues.Page("1")(0, 0))
            Assert.Equal("/no/such/program", GlobalValues.Page("1")(1, 0).LinkPath)
        End Using
    End Sub

    <Fact>
    Public Sub BrokenFilesEndInTheirErrors()
        Using profile As New TestProfile()
            ' A ButtonSize that is no number ends in an ApplicationException; its message is
            ' compared as the code spells it.
            Dim ex As Exception = Assert.Throws(Of ApplicationException)(
                Sub() profile.Start(<Buttons/>, <Setting><ButtonSize>big</ButtonSize><IconSize>48</IconSize></Setting>))
            Assert.Equal("Application read setting error!", ex.Message)

            ex = Assert.Throws(Of ApplicationException)(
                Sub() profile.Start(<Buttons><%= TestProfile.Button("a", "/bin/sh") %><%= TestProfile.Button("a", "/bin/ls") %></Buttons>))
            Assert.Equal("Application read launcer button info error!", ex.Message)
        End Using
    End Sub
End Class
