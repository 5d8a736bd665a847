Imports System.Text
Imports System.Runtime.InteropServices

Namespace Util
''' <summary>
''' Windows のシェルリンク (IShellLinkA) の COM 宣言 (vtable 順)
''' </summary>
<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("000214EE-0000-0000-C000-000000000046")> _
Public Interface IShellLinkA
    ''' <summary>
    ''' Strings go as ANSI (LPStr) to match the A variant of the interface; a StringBuilder passed
    ''' in needs room for the cch characters the shell is told it may fill.
    ''' </summary>
    Sub GetPath(<MarshalAs(UnmanagedType.LPStr)> ByVal pszFile As StringBuilder, ByVal cch As Integer, ByVal pfd As IntPtr, ByVal fFlags As Integer)
    Sub GetIDList(ByRef ppidl As IntPtr)
    Sub SetIDList(ByVal pidl As IntPtr)
    Sub GetDescription(<MarshalAs(UnmanagedType.LPStr)> ByVal pszName As StringBuilder, ByVal cch As Integer)
    Sub SetDescription(<MarshalAs(UnmanagedType.LPStr)> ByVal pszName As String)
    Sub GetWorkingDirectory(<MarshalAs(UnmanagedType.LPStr)> ByVal pszDir As StringBuilder, ByVal cch As Integer)
    Sub SetWorkingDirectory(<MarshalAs(UnmanagedType.LPStr)> ByVal pszDir As String)
    Sub GetArguments(<MarshalAs(UnmanagedType.LPStr)> ByVal pszArgs As StringBuilder, ByVal cch As Integer)
    Sub SetArguments(<MarshalAs(UnmanagedType.LPStr)> ByVal pszArgs As String)
    ''' <summary>
    ''' The hotkey is a 16-bit WORD, hence Short.
    ''' </summary>
    Sub GetHotkey(ByRef pwHotkey As Short)
    Sub SetHotkey(ByVal wHotkey As Short)
    Sub GetShowCmd(ByRef piShowCmd As Integer)
    Sub SetShowCmd(ByVal iShowCmd As Integer)
    Sub GetIconLocation(<MarshalAs(UnmanagedType.LPStr)> ByVal pszIconPath As StringBuilder, ByVal cch As Integer, ByRef piIcon As Integer)
    Sub SetIconLocation(<MarshalAs(UnmanagedType.LPStr)> ByVal pszIconPath As String, ByVal iIcon As Integer)
    Sub SetRelativePath(<MarshalAs(UnmanagedType.LPStr)> ByVal pszPathRel As String, ByVal dwReserved As Integer)
    Sub Resolve(ByVal hwnd As IntPtr, ByVal fFlags As Integer)
    Sub SetPath(<MarshalAs(UnmanagedType.LPStr)> ByVal pszFile As String)
End Interface

''' <summary>
''' Windows の IPersistFile の COM 宣言 (IPersist.GetClassID を先頭に vtable 順)
''' </summary>
<ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("0000010B-0000-0000-C000-000000000046")> _
Public Interface IPersistFile
    Sub GetClassID(ByRef pClassID As Guid)
    ''' <summary>
    ''' PreserveSig keeps the raw HRESULT: 0 (S_OK) means changed since the last save and 1
    ''' (S_FALSE) means unchanged, two success codes the interop layer would otherwise swallow.
    ''' </summary>
    <PreserveSig()> Function IsDirty() As Integer
    ''' <summary>
    ''' Unlike IShellLinkA, IPersistFile takes wide (LPWStr) file names, so Unicode paths pass
    ''' through Load, Save and GetCurFile as they are.
    ''' </summary>
    Sub Load(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszFileName As String, ByVal dwMode As Stgm)
    ''' <summary>
    ''' fRemember travels as a 4-byte Win32 BOOL.
    ''' </summary>
    Sub Save(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszFileName As String, <MarshalAs(UnmanagedType.Bool)> ByVal fRemember As Boolean)
    Sub SaveCompleted(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszFileName As String)
    ''' <summary>
    ''' The callee allocates the returned name; marshalling it ByRef as LPWStr copies it into a .NET
    ''' string and frees the native buffer with CoTaskMemFree.
    ''' </summary>
    Sub GetCurFile(<MarshalAs(UnmanagedType.LPWStr)> ByRef ppszFileName As String)
End Interface

''' <summary>
''' STGM アクセスモード
''' </summary>
Public Enum Stgm As Integer
    ''' <summary>
    ''' STGM_READ is zero, the only mode declared here.
    ''' </summary>
    Read = 0
End Enum
End Namespace
