' Holds the launcher's shared state: folders under the user profile, button and page definitions
' read from two XML files, button and icon sizes, the page being shown and a prebuilt
' selection-frame bitmap. The readers must run in order. ReadApplicationFolder sets the folders
' that AppSetting returns, then ReadLauncherButtons fills the name-keyed button dictionary, then
' ReadLauncherSetting resolves each page's cell names against that dictionary. Any failure inside
' either XML reader becomes an ApplicationException with a fixed message.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml
Namespace Model
Module GlobalValues
    ''' <summary>
    ''' Startup appends this to the current directory, so a working folder of C:\Tools\bin becomes
    ''' C:\Tools\bin\.., its parent, and relative paths such as data\skins resolve from there.
    ''' </summary>
    Public Const APPLICATION_PATH As String = "\.."
    Public Const BUTTON_FILE As String = "LauncherButton.xml"
    Public Const SETTING_FILE As String = "LauncherSetting.xml"
    ''' <summary>
    ''' Only builds DirectoryInfo objects and neither creates nor checks the folders. Slot 0 is the
    ''' root, 1 the link folder and 2 the setting folder, which is the order the AppDirectory,
    ''' AppLinks and AppSetting properties read.
    ''' </summary>
    Public Sub ReadApplicationFolder()
        Dim user_path As String = Environment.GetEnvironmentVariable("USERPROFILE")
        Dim folder(2) As DirectoryInfo

        folder(0) = New DirectoryInfo(user_path + "\.7Launcher")
        folder(1) = New DirectoryInfo(user_path + "\.7Launcher\link")
        folder(2) = New DirectoryInfo(user_path + "\.7Launcher\setting")

        mFolder = folder
    End Sub
    Public Sub ReadLauncherButtons()
        Try
            Dim doc As XmlDocument = New XmlDocument()
            doc.Load(AppSetting.FullName + "\" + BUTTON_FILE)
            Dim buttons As List(Of LauncherButton) = New List(Of LauncherButton)()

            For Each tag As XmlNode In doc.SelectNodes("/Buttons/Button")
                ' Buttons whose WorkPath or IconTarget names a missing file or folder are not
                ' added, so they never reach the dictionary.
                LauncherButton.CreateButtonData(buttons, tag)
            Next
            mButtonList = New Dictionary(Of String, LauncherButton)()
            For Each button As LauncherButton In buttons
                ' A second button with the same Name makes Add throw, which the catch turns into
                ' the read error.
                mButtonList.Add(button.Name, button)
            Next
        Catch e As Exception
            Throw New ApplicationException("Application read launcer button info error!")
        End Try
    End Sub

    Public Sub ReadLauncherSetting()
        Try
            Dim doc As XmlDocument = New XmlDocument()
            doc.Load(AppSetting.FullName + "\" + SETTING_FILE)
            
            Dim setting As XmlNode = doc.SelectSingleNode("/Setting")
            ' A missing element or non-numeric text throws here and ends the read.
            mButtonSize = Integer.Parse(setting.SelectSingleNode("ButtonSize").InnerText)
            mIconSize = Integer.Parse(setting.SelectSingleNode("IconSize").InnerText)
            Dim pages As List(Of LauncherPage) = New List(Of LauncherPage)()
            For Each tag As XmlNode In doc.SelectNodes("/Setting/Page")
                ' Cells naming buttons absent from mButtonList stay empty.
                LauncherPage.CreatePageData(pages, tag, mButtonList)
            Next
            mPageList = New SortedList(Of String, LauncherPage)()
            For Each pge As LauncherPage In pages
                ' Pages are kept sorted by name, and a duplicate name throws.
                mPageList.Add(pge.Name, pge)
            Next

            mSelectFrame = New Bitmap(mButtonSize, mButtonSize)
            ' This relative path resolves against the current directory, which startup has already
            ' moved to the parent folder. It is read first, so a missing file leaves no Graphics.
            Dim img As Image = Image.FromFile("data\skins\select_fram.png")
            Dim g As Graphics = Graphics.FromImage(mSelectFrame)

            g.SmoothingMode = SmoothingMode.HighQuality
            ' The frame is inset. With ButtonSize 64 it spans 2 to 61, a 59-pixel square that
            ' leaves 2 pixels at the top and left and 3 at the right and bottom.
            g.DrawImage(img, 2, 2, mButtonSize - 5, mButtonSize - 5)
            ' Disposing the loaded image releases its file, and the drawn pixels stay in
            ' mSelectFrame.
            img.Dispose()
            g.Dispose()
        Catch e As Exception
            Throw New ApplicationException("Application read setting error!")
        End Try
    End Sub
    Public ReadOnly Property AppDirectory() As DirectoryInfo
        Get
            Return mFolder(0)
        End Get
    End Property
    Public ReadOnly Property AppLinks() As DirectoryInfo
        Get
            Return mFolder(1)
        End Get
    End Property
    Public ReadOnly Property AppSetting() As DirectoryInfo
        Get
            Return mFolder(2)
        End Get
    End Property
    Public ReadOnly Property ButtonSize() As Integer
        Get
            Return mButtonSize
        End Get
    End Property
    Public ReadOnly Property IconSize() As Integer
        Get
            Return mIconSize
        End Get
    End Property
    Public ReadOnly Property Page(ByVal name As String) As LauncherPage
        Get
            ' An unknown name gives Nothing, which startup treats as a load failure.
            If mPageList.ContainsKey(name) Then
                Return mPageList(name)
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Pages() As IList(Of LauncherPage)
        Get
            Return mPageList.Values
        End Get
    End Property

    Public Property CurrentPage() As LauncherPage
        Get
            Return mCurrent
        End Get
        Set(ByVal value As LauncherPage)
            mCurrent = value
        End Set
    End Property
    Public ReadOnly Property SelectFrame() As Image
        Get
            Return mSelectFrame
        End Get
    End Property
    Private mFolder() As DirectoryInfo
    Private mButtonSize As Integer
    Private mIconSize As Integer
    Private mButtonList As Dictionary(Of String, LauncherButton)
    Private mPageList As SortedList(Of String, LauncherPage)
    Private mCurrent As LauncherPage
    Private mSelectFrame As Bitmap
End Module
End Namespace
