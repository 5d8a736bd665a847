Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Namespace Util
Public Class CryptoRij

#Region "Properties & Variables"
    Private RijManaged As RijndaelManaged

    Private m_KeyString As String
    Public Property KeyString() As String
        Get
            Return m_KeyString
        End Get

        Set(ByVal Value As String)
            m_KeyString = Value
            If m_KeyString = String.Empty Then m_KeyString = "system"

            Dim tmpKey As String = m_KeyString
            If RijManaged.LegalKeySizes.Length > 0 Then
                'Получаем минимальный размер ключа
                Dim KeySize As Int32 = CInt(RijManaged.LegalKeySizes(0).MinSize / 8)
                If tmpKey.Length > KeySize Then
                    tmpKey = tmpKey.Substring(0, KeySize)
                ElseIf tmpKey.Length < KeySize Then
                    tmpKey = tmpKey.PadRight(KeySize, " "c)
                End If
            End If
            Me.Key = System.Text.Encoding.ASCII.GetBytes(tmpKey)
        End Set

    End Property
    Private IV As Byte() = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, &H9, &H10, &H13, &H12, &H13, &H14, &H15, &H16}
    Private Key As Byte()
#End Region

    '#############################################################################################
    Public Sub New(ByVal keyString As String)
        Me.RijManaged = New RijndaelManaged
        Me.KeyString = keyString
    End Sub

    '#############################################################################################
    Public Function Encrypt(ByVal orgText As String) As String

        'get the bytes of the string
        Dim bytesToBeEncrypted As Byte() = (New UnicodeEncoding).GetBytes(orgText)
        'create the encryption stream
        Dim memStream As MemoryStream = New MemoryStream()
        Dim crStream As CryptoStream = New CryptoStream(memStream, RijManaged.CreateEncryptor(Key, IV), CryptoStreamMode.Write)

        'write the bytes into the CryptoStream and close it
        crStream.Write(bytesToBeEncrypted, 0, bytesToBeEncrypted.Length)
        crStream.FlushFinalBlock()
        crStream.Close()

        'get the bytes from the memory stream
        Dim encBytes As Byte() = memStream.ToArray
        'convert the encrypted bytes to a string and return it
        Dim res As String = Convert.ToBase64String(encBytes)

        memStream.Close()
        Return res
    End Function

    Public Function Decrypt(ByVal encText As String) As String

        Dim encBytes = Convert.FromBase64String(encText)

        'create a memory stream for the bytes
        Dim memStream As MemoryStream = New MemoryStream(encBytes, 0, encBytes.Length)
        'create a CryptoStream and assign the memory stream
        Dim crStream As CryptoStream = New CryptoStream(memStream, RijManaged.CreateDecryptor(Key, IV), CryptoStreamMode.Read)

        Dim sRead As StreamReader = New StreamReader(crStream, New System.Text.UnicodeEncoding())

        'read the bytes from the stream and convert them to a unicode string
        Dim dectext As String = sRead.ReadToEnd()
        sRead.Close()
        crStream.Close()

        Return dectext
    End Function

End Class
End Namespace
