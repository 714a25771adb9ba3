Imports System.Reflection
Imports Launcher7.Model

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A user for one test: a new USERPROFILE, the repository as the program folder, and the startup
''' calls in the order MyApplication makes them.
''' </summary>
Public NotInheritable Class TestProfile
    Implements IDisposable

    ''' <summary>The repository, which holds bin/ and data/: the tests run from tests/bin.</summary>
    Public Shared ReadOnly ProgramFolder As String =
        Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(TestProfile).Assembly.Location), "..", ".."))

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("USERPROFILE", Folder)
        Environment.CurrentDirectory = ProgramFolder
    End Sub

    ''' <summary>
    ''' Startup: the folders and default files, then the user's settings, where given, are
    ''' written, then read.
    ''' </summary>
    Public Sub Start(Optional ByVal buttons As XElement = Nothing, Optional ByVal setting As XElement = Nothing)
        GlobalValues.ReadApplicationFolder()
        GetType(Launcher7.My.MyApplication).GetMethod("CheckApplicationDirectory", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(New Launcher7.My.MyApplication(), Nothing)
        If buttons IsNot Nothing Then buttons.Save(SettingFile("LauncherButton.xml"))
        If setting IsNot Nothing Then setting.Save(SettingFile("LauncherSetting.xml"))
        GlobalValues.ReadLauncherButtons()
        GlobalValues.ReadLauncherSetting()
    End Sub

    Public Function SettingFile(ByVal name As String) As String
        Return Path.Combine(Folder, ".7Launcher", "setting", name)
    End Function

    Public Shared Function Button(ByVal name As String, ByVal link As String, Optional ByVal icon As String = "/bin/sh", Optional ByVal argument As String = "") As XElement
        Return <Button Name=<%= name %> Title=<%= name & " title" %>>
                   <LinkTarget><%= link %></LinkTarget>
                   <Argument><%= argument %></Argument>
                   <WorkPath/>
                   <IconTarget><%= icon %></IconTarget>
                   <Privilege/>
               </Button>
    End Function

    Public Shared Function Setting(ByVal ParamArray pages As XElement()) As XElement
        Return <Setting><ButtonSize>64</ButtonSize><IconSize>48</IconSize><%= pages %></Setting>
    End Function

    ''' <summary>A one-colour PNG icon of 48 pixels in this user's folder.</summary>
    Public Function PngIcon(ByVal colour As Color) As String
        Dim file As String = Path.Combine(Folder, colour.Name & ".png")
        Using bmp As New Bitmap(48, 48)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(colour)
            End Using
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    Public Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Calls a control's protected On... method, as Windows Forms does for an event.</summary>
    Public Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    ''' <summary>What a control paints.</summary>
    Public Shared Function Snapshot(ByVal target As Control) As Bitmap
        Dim bmp As New Bitmap(target.Width, target.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            Raise(target, "OnPaint", New PaintEventArgs(g, target.ClientRectangle))
        End Using
        Return bmp
    End Function

    ''' <summary>Answers the next dialog: types the text, where given, then OK, or Cancel.</summary>
    Public Shared Sub Answer(ByVal ok As Boolean, Optional ByVal text As String = Nothing)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                If dialog Is Nothing Then Return
                timer.Dispose()
                Dim tree As TreeView = dialog.Controls.OfType(Of TreeView).FirstOrDefault()
                If text IsNot Nothing AndAlso tree IsNot Nothing Then
                    tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = text)
                ElseIf text IsNot Nothing Then
                    dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = text
                End If
                If ok Then dialog.AcceptButton.PerformClick() Else dialog.CancelButton.PerformClick()
            End Sub
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
            form.Dispose()
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class
