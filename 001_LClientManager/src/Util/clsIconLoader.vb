Imports System.Runtime.InteropServices

Namespace Util
Public Class clsIconLoader

    Private Sub New()
        ' Do Nothing
    End Sub

    ''' <summary>
    ''' Load an icon from a *.exe or a *.dll 
    ''' </summary>
    ''' <param name="exeFile">Full path to *.exe or *.dll</param>
    ''' <returns>An icon instance if an icon is found, or Nothing</returns>
    Public Shared Function LoadIcon(ByVal exeFile As String) As Icon
        Dim icn As Icon = Nothing

        If System.IO.File.Exists(exeFile) Then
            Dim info As SHFILEINFO
            info = New SHFILEINFO()

            SHGetFileInfo(exeFile, 0, info, Marshal.SizeOf(info), SHGFI_ICON)
            icn = CType(Icon.FromHandle(info.hIcon).Clone(), Icon)
            DestroyIcon(info.hIcon)

        End If

        Return icn

    End Function

    '  Define the SHFILEINFO structure for storing the icon 
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As UInteger
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    <DllImport("Shell32.dll", EntryPoint:="SHGetFileInfo", CharSet:=CharSet.Auto)> _
    Public Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As Int32, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Int32, ByVal uFlags As Int32) As IntPtr
    End Function

    <DllImport("User32.dll")> _
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    Private Const SHGFI_ICON As Int32 = &H100

End Class
End Namespace
