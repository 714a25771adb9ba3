Imports System.Runtime.InteropServices
Namespace Model
''' <summary>
''' Base for controls that show the shell icon of a file or folder.
''' </summary>
Public Class ImageButton

    ''' Win32 Icon Extraction Functions
    <DllImport("comctl32")> _
    Protected Shared Function ImageList_Create(ByVal cx As Integer, _
                                               ByVal cy As Integer, _
                                               ByVal flags As UInt32, _
                                               ByVal cInitial As Integer, _
                                               ByVal cGrow As Integer) As IntPtr
    End Function

    <DllImport("shell32.dll")> _
    Protected Shared Function SHGetFileInfo(ByVal pszPath As String, _
                                            ByVal dwFileAttributes As Integer, _
                                            ByRef psfi As SHFILEINFO, _
                                            ByVal cbFileInfo As Integer, _
                                            ByVal uFlags As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Imported by ordinal 727 rather than by name.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="#727")> _
    Protected Shared Function SHGetImageList(ByVal iImageList As Integer, _
                                             ByRef riid As Guid, _
                                             ByRef ppv As IntPtr) As Integer
    End Function


    <DllImport("comctl32")> _
    Protected Shared Function ImageList_GetIcon(ByVal himl As IntPtr, ByVal i As Integer, ByVal flags As Integer) As IntPtr
    End Function


    <DllImport("comctl32")> _
    Protected Shared Function ImageList_Destroy(ByVal himl As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")> _
    Protected Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Integer
    End Function

    Protected Function CreateIconImage(ByVal path As String) As Image
        Dim pIcon As Image = Nothing
        ' Any path not ending in ".png" (case ignored) goes to GetIconImage. Only PNG files are
        ' read with Image.FromFile.
        If Right(path, 4).ToUpper <> ".PNG" Then
            pIcon = GetIconImage(path)
        Else
            pIcon = Image.FromFile(path)
        End If
        Return pIcon
    End Function

    '''<summary>
    ''' Returns an Image object from a file name
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    Protected Function GetIconImage(ByVal path As String) As Image
        Dim iconList As IntPtr
        Dim systemList As IntPtr
        Dim result As IntPtr
        Dim iconListGuid As Guid
        Dim bmp As Image
        Dim info As New SHFILEINFO()

        ' The IID of IImageList, which is the interface requested from SHGetImageList.
        iconListGuid = New Guid("46EB5926-582E-4017-9FDF-E8998DAA0950")
        bmp = Nothing

        ' 256x256 icon, so index is 4.
        ' 48x48 icon, so index is 2.
        ' 16x16 icon, so index is 0.
        iconList = ImageList_Create(GlobalValues.IconSize, GlobalValues.IconSize, ILC_COLOR Or ILC_MASK, 4, 0)

        'Get the system image list, which is shared and must not be destroyed
        SHGetImageList(SHIL_EXTRALARGE, iconListGuid, systemList)

        ' With SHGFI_SYSICONINDEX, info.iIcon is the index into the system image list. A zero
        ' result means no icon information was found, and Nothing is returned.
        result = SHGetFileInfo(path, _
                                0, _
                                  info, _
                                  Marshal.SizeOf(info), _
                                  SHGFI_ICON Or SHGFI_SYSICONINDEX Or SHGFI_LINKOVERLAY)

        'Get the specific icon (by index)
        If Not result.Equals(IntPtr.Zero) Then
            ' SHGFI_ICON also hands back an icon of its own, which is not used here.
            DestroyIcon(info.hIcon)

            ' Flag 0 asks for the icon drawn normally, using the index filled in by SHGetFileInfo.
            Dim hIcon As IntPtr = ImageList_GetIcon(systemList, info.iIcon, 0)

            'convert the HICON to an Image object
            Dim icon As System.Drawing.Icon = System.Drawing.Icon.FromHandle(hIcon)
            bmp = icon.ToBitmap()
            DestroyIcon(hIcon)
        End If
        ImageList_Destroy(iconList)

        ' This is Nothing when the lookup fails, so callers must check before drawing.
        Return bmp

    End Function

End Class
End Namespace
