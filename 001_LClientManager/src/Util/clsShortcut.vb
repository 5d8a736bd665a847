Imports System.Text
Imports System.Runtime.InteropServices

Namespace Util
Public Class clsShortcut
    Implements IDisposable

    Private m_ShellLink As IShellLinkA
    Private m_LinkPath As String
    Const MAX_PATH As Int32 = 260 ' Maximum path length

#Region "Constructor, Finalizer, and Dispose Methods"

    Public Sub New(ByVal linkPath As String)
        m_LinkPath = linkPath

        ' Initialize the ShellLink object
        ' -------------------------------------------------------------
        Dim clsid As New Guid("00021401-0000-0000-C000-000000000046")
        Dim comType As Type = Type.GetTypeFromCLSID(clsid)
        m_ShellLink = DirectCast(Activator.CreateInstance(comType), IShellLinkA)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        'If ShellLink is not null release it.
        If Not (m_ShellLink Is Nothing) Then
            ' Release COM Object (not necessary in VS 2005)
            Marshal.ReleaseComObject(m_ShellLink)
            m_ShellLink = Nothing
        End If
    End Sub

#End Region

#Region "Shortcut Properties"

    ''' <summary>
    ''' Opens an existing shortcut file.
    ''' </summary>
    Public Sub Open(ByVal linkfile As String)

        ' Get the IPersistFile Interface for loading the shortcut
        Dim PersistFile As IPersistFile = DirectCast(m_ShellLink, IPersistFile)

        PersistFile.Load(linkfile, Stgm.Read)

    End Sub

    ''' <summary>
    ''' Saves the in-memory shortcut to disk.
    ''' </summary>
    Public Sub [Save]()
        ' Get the IPersistFile Interface for saving the shortcut
        Dim PersistFile As IPersistFile = DirectCast(m_ShellLink, IPersistFile)

        PersistFile.Save(m_LinkPath, True)

    End Sub

    Public WriteOnly Property Description() As [String]
        Set(ByVal value As [String])
            m_ShellLink.SetDescription([value])
        End Set
    End Property

    ''' <summary>
    ''' Working directory when any resources are opened.
    ''' </summary>
    Public Property WorkingDirectory() As [String]
        Get
            Dim sb As StringBuilder = New StringBuilder(MAX_PATH, MAX_PATH)

            ' Get the working directory.
            m_ShellLink.GetWorkingDirectory(sb, sb.Capacity)

            Return sb.ToString()
        End Get
        Set(ByVal value As [String])
            m_ShellLink.SetWorkingDirectory([value])
        End Set
    End Property

    ''' <summary>
    ''' Fully qualified path of the link's target.
    ''' </summary>
    Public WriteOnly Property Path() As [String]
        Set(ByVal value As [String])
            m_ShellLink.SetPath([value])
        End Set
    End Property

    ''' <summary>
    ''' Path of the icon used by this shortcut.
    ''' </summary>
    Public WriteOnly Property IconPath() As [String]
        Set(ByVal value As [String])
            m_ShellLink.SetIconLocation([value], 0)
        End Set
    End Property

    ''' <summary>
    ''' Window state of the shortcut.
    ''' </summary>
    Public WriteOnly Property WindowStyle() As System.Diagnostics.ProcessWindowStyle
        Set(ByVal value As System.Diagnostics.ProcessWindowStyle)
            Dim cmd As Int32

            Select Case value
                Case ProcessWindowStyle.Normal
                    cmd = 1 'SW_SHOWNORMAL;
                    Exit Select
                Case ProcessWindowStyle.Minimized
                    cmd = 7 'SW_SHOWMINNOACTIVE;
                    Exit Select
                Case ProcessWindowStyle.Maximized
                    cmd = 3 'SW_SHOWMAXIMIZED;
                    Exit Select
                Case Else
                    Throw New ArgumentException("Unsupported ProcessWindowStyle value.")
            End Select
            m_ShellLink.SetShowCmd(cmd)
        End Set
    End Property
#End Region

End Class
End Namespace
