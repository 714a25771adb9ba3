' A user control that holds six text fields for a launch entry: name, title, target, arguments,
' working folder and icon. It fills them from a dropped .lnk or .exe file, copies them from an
' AdjustButton, or clears them, and its read-only properties expose the values. User edits raise
' ChangeTextEvent through the shared TextChanged handler. Bulk fills detach that handler, set
' every field, reattach it and raise the event once, so listeners get one notification per fill
' rather than one per field.
Imports System.IO
Imports System.ComponentModel
Namespace Views
Public NotInheritable Class LinkControl
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent()呼び出しの後で初期化を追加します。
        EnableTextChange()
    End Sub
    ''' <summary>
    ''' Call this only after DisableTextChange. Calling it twice adds each handler twice and
    ''' doubles every ChangeTextEvent.
    ''' </summary>
    Private Sub EnableTextChange()
        AddHandler nameText.TextChanged, AddressOf controlTextChanged
        AddHandler titleText.TextChanged, AddressOf controlTextChanged
        AddHandler linkText.TextChanged, AddressOf controlTextChanged
        AddHandler argumentText.TextChanged, AddressOf controlTextChanged
        AddHandler workPathText.TextChanged, AddressOf controlTextChanged
        AddHandler iconPathText.TextChanged, AddressOf controlTextChanged
    End Sub
    ''' <summary>
    ''' Must be paired with a later EnableTextChange, or user edits stop raising ChangeTextEvent.
    ''' </summary>
    Private Sub DisableTextChange()
        RemoveHandler nameText.TextChanged, AddressOf controlTextChanged
        RemoveHandler titleText.TextChanged, AddressOf controlTextChanged
        RemoveHandler linkText.TextChanged, AddressOf controlTextChanged
        RemoveHandler argumentText.TextChanged, AddressOf controlTextChanged
        RemoveHandler workPathText.TextChanged, AddressOf controlTextChanged
        RemoveHandler iconPathText.TextChanged, AddressOf controlTextChanged
    End Sub
    ''' <summary>
    ''' Detaching the handlers keeps the six assignments silent, and no event is raised afterwards,
    ''' so listeners are not told the fields were emptied.
    ''' </summary>
    Public Sub ClearProperties()
        DisableTextChange()
        nameText.Text = String.Empty
        titleText.Text = String.Empty
        linkText.Text = String.Empty
        argumentText.Text = String.Empty
        workPathText.Text = String.Empty
        iconPathText.Text = String.Empty
        EnableTextChange()
    End Sub
    ''' <summary>
    ''' Only .lnk and .exe are handled; any other extension, or none, leaves every field unchanged
    ''' and raises nothing. For example, "C:\Tools\Notepad.exe" gives name and title "Notepad", work
    ''' path "C:\Tools", and target and icon "C:\Tools\Notepad.exe".
    ''' </summary>
    Public Sub SetProperties(ByVal filePath As String)
        Dim fi As New FileInfo(filePath)
        ' Drops the extension, so "Notepad.exe" gives "Notepad".
        Dim nameNoExtension As String = Path.GetFileNameWithoutExtension(fi.Name)
        Dim newPath As String
        ' The match ignores case, as Windows does, so ".EXE" is a program too.
        Select Case fi.Extension.ToLower()
            ' The argument and working-folder fields are not touched here, so they keep whatever
            ' they held before the drop.
            Case ".lnk"
                DisableTextChange()
                nameText.Text = nameNoExtension
                titleText.Text = nameNoExtension
                '.linkファイル内の.linkのパスが常に変わってしまうため、新しいパスで上書き保存する。
                newPath = Model.GlobalValues.AppLinks.FullName & "\" & fi.Name
                ' CopyTo does not overwrite, so an existing copy with the same name is deleted
                ' first. A shortcut dropped from the link folder itself is already its copy.
                If Not String.Equals(New FileInfo(newPath).FullName, fi.FullName, StringComparison.OrdinalIgnoreCase) Then
                    If File.Exists(newPath) Then File.Delete(newPath)
                    fi.CopyTo(newPath)
                End If
                ' Target and icon point at the copy in the link folder, not at the dropped
                ' original.
                linkText.Text = newPath
                iconPathText.Text = newPath
                EnableTextChange()
                ' Raised once, after the handlers are back, so listeners see the finished fill.
                RaiseEvent ChangeTextEvent(Me)
            Case ".exe"
                DisableTextChange()
                nameText.Text = nameNoExtension
                titleText.Text = nameNoExtension
                ' Only the program case sets the working folder, to the folder that holds the
                ' program.
                workPathText.Text = fi.DirectoryName
                linkText.Text = fi.FullName
                iconPathText.Text = fi.FullName
                EnableTextChange()
                RaiseEvent ChangeTextEvent(Me)
        End Select
    End Sub
    ''' <summary>
    ''' Loads all six of the button's values, with a single ChangeTextEvent at the end.
    ''' </summary>
    Public Sub SetProperties(ByVal button As AdjustButton)
        DisableTextChange()
        With button
            nameText.Text = .Name
            titleText.Text = .Title
            linkText.Text = .LinkPath
            argumentText.Text = .Argument
            workPathText.Text = .WorkPath
            iconPathText.Text = .IconPath
        End With
        EnableTextChange()
        RaiseEvent ChangeTextEvent(Me)
    End Sub
    Private Sub btnLink_Click(sender As System.Object, e As System.EventArgs) Handles btnLink.Click
        ChooseFile(linkText)
    End Sub
    Private Sub btnWorkPath_Click(sender As System.Object, e As System.EventArgs) Handles btnWorkPath.Click
        ' Cancel keeps the old folder. OK sets the field, and its TextChanged handler then raises
        ' ChangeTextEvent.
        Using dialog As New FolderBrowserDialog()
            If dialog.ShowDialog() = DialogResult.OK Then workPathText.Text = dialog.SelectedPath
        End Using
    End Sub
    Private Sub btnIconPath_Click(sender As System.Object, e As System.EventArgs) Handles btnIconPath.Click
        ChooseFile(iconPathText)
    End Sub
    ''' <summary>
    ''' The chosen file goes into the field, whose TextChanged raises ChangeTextEvent. Cancel leaves
    ''' the field as it was.
    ''' </summary>
    Private Sub ChooseFile(ByVal field As TextBox)
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then field.Text = OpenFileDialog1.FileName
    End Sub
    ''' <summary>
    ''' One handler serves all six fields. It passes the control rather than the field, so listeners
    ''' read the values through the properties below.
    ''' </summary>
    Private Sub controlTextChanged(sender As Object, e As EventArgs)
        RaiseEvent ChangeTextEvent(Me)
    End Sub
    Public Event ChangeTextEvent(ByVal sender As LinkControl)
    ''' <summary>
    ''' Each property returns the live field text, so it includes edits not yet passed on to any
    ''' listener.
    ''' </summary>
    Public ReadOnly Property LinkName As String
        Get
            Return nameText.Text
        End Get
    End Property
    Public ReadOnly Property Title As String
        Get
            Return titleText.Text
        End Get
    End Property
    Public ReadOnly Property LinkPath As String
        Get
            Return linkText.Text
        End Get
    End Property
    Public ReadOnly Property Argument As String
        Get
            Return argumentText.Text
        End Get
    End Property
    Public ReadOnly Property WorkPath As String
        Get
            Return workPathText.Text
        End Get
    End Property
    Public ReadOnly Property IconPath As String
        Get
            Return iconPathText.Text
        End Get
    End Property
End Class
End Namespace
