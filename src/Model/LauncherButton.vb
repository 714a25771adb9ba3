' Turns one Button XML element into a read-only launcher entry and expands %NAME% environment
' references in its three path values. CreateButtonData builds the entry through the private
' constructor. It keeps the entry only when the working folder and icon path exist or are empty. A
' missing attribute or child element makes the constructor throw, which aborts the whole button
' read.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Namespace Model
Public NotInheritable Class LauncherButton
    Public Shared Sub CreateButtonData(ByVal buttonList As List(Of LauncherButton), ByVal buttonTag As XmlNode)
        Dim button As LauncherButton = New LauncherButton(buttonTag)

        With button
            ' LinkTarget is not checked, so a button whose link target is missing is still kept.
            If .CheckExists(.mWorkPath) AndAlso .CheckExists(.mIconTarget) Then
                buttonList.Add(button)
            End If
        End With
    End Sub
    Private Sub New(ByVal buttonTag As XmlNode)
        With buttonTag
            mName = .Attributes("Name").Value.Trim()
            mTitle = .Attributes("Title").Value.Trim()
        End With

        mLinkTarget = ExpandPath(GetTagValue(buttonTag, "LinkTarget"))
        mArgument = GetTagValue(buttonTag, "Argument")
        mWorkPath = ExpandPath(GetTagValue(buttonTag, "WorkPath"))
        mIconTarget = ExpandPath(GetTagValue(buttonTag, "IconTarget"))
        mPrivilege = GetTagValue(buttonTag, "Privilege")
    End Sub
    Private Function GetTagValue(ByVal buttonTag As XmlNode, ByVal valueName As String) As String
        ' SelectSingleNode gives Nothing for a missing child, so each of the five elements must be
        ' present, even if it is empty.
        Return buttonTag.SelectSingleNode(valueName).InnerText.Trim()
    End Function
    ''' <summary>
    ''' An empty path counts as present, while a non-empty one must name an existing file or folder.
    ''' </summary>
    Private Function CheckExists(ByVal path As String) As Boolean
        If path <> "" Then
            If Not File.Exists(path) AndAlso Not Directory.Exists(path) Then
                Return False
            End If
        End If
        Return True
    End Function
    Private Function ExpandPath(ByVal line As String) As String
        Dim buffer As StringBuilder = New StringBuilder(line)
        Dim chars() As Char = {"%"c}

        ' The lazy pattern pairs percent signs from the left, so %SystemRoot%\%USERNAME% yields
        ' two separate matches. Replace swaps every copy of a match at once. An undefined variable
        ' gives Nothing, which removes the reference from the text.
        For Each match As Match In Regex.Matches(line, "%.*?%")
            Dim value As String = Environment.GetEnvironmentVariable(match.Value.Trim(chars))
            buffer.Replace(match.Value, value)
        Next
        Return buffer.ToString()
    End Function
    Public ReadOnly Property Name() As String
        Get
            Return mName
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Return mTitle
        End Get
    End Property
    Public ReadOnly Property LinkPath() As String
        Get
            Return mLinkTarget
        End Get
    End Property
    Public ReadOnly Property Argument() As String
        Get
            Return mArgument
        End Get
    End Property
    Public ReadOnly Property IconPath() As String
        Get
            Return mIconTarget
        End Get
    End Property
    Public ReadOnly Property WorkPath() As String
        Get
            Return mWorkPath
        End Get
    End Property
    Public ReadOnly Property Privilege() As String
        Get
            Return mPrivilege
        End Get
    End Property
    Private mName As String
    Private mTitle As String
    Private mLinkTarget As String
    Private mArgument As String
    Private mWorkPath As String
    Private mIconTarget As String
    Private mPrivilege As String
End Class
End Namespace
