' Declares native structures and flag constants for shell and window calls, with fields in the
' order of their native layouts. ImageButton passes SHFILEINFO to SHGetFileInfo. It also combines
' the ILC_, SHIL_ and SHGFI_ constants with Or to pick the icon it extracts.
Imports System.Runtime.InteropServices

Namespace Model
Public Module Win32
    ''' <summary>
    ''' The field order and the fixed string lengths of 260 and 80 must match the native SHFILEINFO
    ''' layout, or SHGetFileInfo writes into the wrong fields.
    ''' </summary>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr ' : the handle to the icon that represents the file
        Public iIcon As Int32 ' : the index of the icon image within the system image list
        Public dwAttributes As Int32 ' : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' ILC_COLOR is 0, so ILC_COLOR Or ILC_MASK is just 1, which means the default color depth with
    ''' a mask.
    ''' </summary>
    Public Const ILC_MASK As Integer = &H1%
    Public Const ILC_COLOR As Integer = &H0%

    ''' <summary>
    ''' Passed to SHGetImageList to pick the extra-large system image list.
    ''' </summary>
    Public Const SHIL_EXTRALARGE As Integer = &H2%

    Public Const SHGFI_ADDOVERLAYS As Int32 = &H20
    ''' <summary>
    ''' This value is zero, so large icons are requested whenever SHGFI_SMALLICON is left out.
    ''' </summary>
    Public Const SHGFI_LARGEICON As Int32 = &H0
    Public Const SHGFI_SMALLICON As Int32 = &H1

    Public Const SHGFI_ATTRIBUTES As Int32 = &H800
    Public Const SHGFI_ATTR_SPECIFIED As Int32 = &H20000
    Public Const SHGFI_DISPLAYNAME As Int32 = &H200
    Public Const SHGFI_EXETYPE As Int32 = &H2000
    ''' <summary>
    ''' Each flag is a separate bit. ImageButton's SHGFI_ICON Or SHGFI_SYSICONINDEX Or
    ''' SHGFI_LINKOVERLAY is &amp;H100 + &amp;H4000 + &amp;H8000 = &amp;HC100.
    ''' </summary>
    Public Const SHGFI_ICON As Int32 = &H100
    Public Const SHGFI_ICONLOCATION As Int32 = &H1000
    Public Const SHGFI_LINKOVERLAY As Int32 = &H8000
    Public Const SHGFI_OPENICON As Int32 = &H2
    Public Const SHGFI_OVERLAYINDEX As Int32 = &H40
    Public Const SHGFI_PIDL As Int32 = &H8
    Public Const SHGFI_SELECTED As Int32 = &H10000
    Public Const SHGFI_SHELLICONSIZE As Int32 = &H4
    Public Const SHGFI_SYSICONINDEX As Int32 = &H4000
    Public Const SHGFI_TYPENAME As Int32 = &H400
    Public Const SHGFI_USEFILEATTRIBUTES As Int32 = &H10

    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure
    Public Structure MARGINS
        Public cxLeftWidth As Integer
        ''' <summary>
        ''' Dim inside a Structure declares a public field, so all four margins are public like
        ''' cxLeftWidth.
        ''' </summary>
        Dim cxRightWidth As Integer
        Dim cyTopHeight As Integer
        Dim cyBottomHeight As Integer

        Public Sub New(ByVal left As Integer, _
                       ByVal right As Integer, _
                       ByVal top As Integer, _
                       ByVal bottom As Integer)
            cxLeftWidth = left
            cxRightWidth = right
            cyTopHeight = top
            cyBottomHeight = bottom
        End Sub
    End Structure
    Public Structure DWM_BLURBEHIND
        Public dwFlags As Int32
        ''' <summary>
        ''' The native BOOL fields are declared as Int32 so each takes its four bytes.
        ''' </summary>
        Public fEnable As Int32
        Public hRgnBlur As IntPtr
        Public fTransitionOnMaximized As Int32
    End Structure
End Module
End Namespace
