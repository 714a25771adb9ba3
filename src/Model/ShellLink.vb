Imports System.Runtime.InteropServices
Imports System.Text
Namespace Model
''' <summary>
''' The Windows shell link class (CLSID_ShellLink). New creates it through COM; cast it to
''' IShellLink to set the target and to IPersistFile to save the .lnk file.
''' </summary>
<ComImport(), Guid("00021401-0000-0000-C000-000000000046")> _
Public Class ShellLinkObject
End Class

''' <summary>
''' IShellLinkW. The methods stand in their native vtable order, so none may be moved or dropped.
''' </summary>
<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), _
 Guid("000214F9-0000-0000-C000-000000000046")> _
Public Interface IShellLink
    Sub GetPath(<Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal pszFile As StringBuilder, _
                ByVal cch As Integer, ByVal pfd As IntPtr, ByVal fFlags As SLGP)
    Sub GetIDList(ByRef ppidl As IntPtr)
    Sub SetIDList(ByVal pidl As IntPtr)
    Sub GetDescription(<Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal pszName As StringBuilder, _
                       ByVal cch As Integer)
    Sub SetDescription(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszName As String)
    Sub GetWorkingDirectory(<Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal pszDir As StringBuilder, _
                            ByVal cch As Integer)
    Sub SetWorkingDirectory(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszDir As String)
    Sub GetArguments(<Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal pszArgs As StringBuilder, _
                     ByVal cch As Integer)
    Sub SetArguments(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszArgs As String)
    Sub GetHotkey(ByRef pwHotkey As Short)
    Sub SetHotkey(ByVal wHotkey As Short)
    Sub GetShowCmd(ByRef piShowCmd As Integer)
    Sub SetShowCmd(ByVal iShowCmd As Integer)
    Sub GetIconLocation(<Out(), MarshalAs(UnmanagedType.LPWStr)> ByVal pszIconPath As StringBuilder, _
                        ByVal cch As Integer, ByRef piIcon As Integer)
    Sub SetIconLocation(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszIconPath As String, _
                        ByVal iIcon As Integer)
    Sub SetRelativePath(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszPathRel As String, _
                        ByVal dwReserved As Integer)
    Sub Resolve(ByVal hwnd As IntPtr, ByVal fFlags As Integer)
    Sub SetPath(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszFile As String)
End Interface
End Namespace
