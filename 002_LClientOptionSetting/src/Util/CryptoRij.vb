Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Namespace Util

    ''' <summary>
    ''' Encrypts strings to Base64 text with Rijndael and decrypts them back, using the key built by
    ''' KeyString and the fixed IV, so text round-trips only between instances given the same
    ''' KeyString.
    ''' </summary>
    Public Class CryptoRij

        Dim RijManaged As RijndaelManaged

        Public Sub New(ByVal keyString As String)
            ' Must be created before KeyString is assigned, because the KeyString setter reads
            ' RijManaged.LegalKeySizes.
            RijManaged = New RijndaelManaged
            Me.KeyString = keyString
        End Sub


        ''' <summary>
        ''' The same 16-byte IV is passed to both CreateEncryptor and CreateDecryptor.
        ''' </summary>
        Dim IV As Byte() = {1, 2, 3, 4, 5, 6, 7, 8, 9, &H10, &H13, &H12, &H13, &H14, &H15, &H16}

        Private m_KeyString As String
        Public Property KeyString() As String
            Set(ByVal Value As String)
                m_KeyString = Value
                ' An empty value is replaced by "system", which Get then returns; in VB, Nothing
                ' also compares equal to String.Empty here.
                If m_KeyString = String.Empty Then m_KeyString = "system"

                Dim keyText As String = m_KeyString

                Dim KeySize As Integer
                If RijManaged.LegalKeySizes.Length > 0 Then
                    ' MinSize is in bits; for Rijndael it is 128, so the key text is fitted to 16
                    ' characters.
                    KeySize = CInt(RijManaged.LegalKeySizes(0).MinSize / 8)

                    ' For example, "abc" becomes "abc" plus 13 spaces, and a 20-character value
                    ' keeps only its first 16, so values sharing those 16 characters yield the
                    ' same key.
                    If keyText.Length > KeySize Then
                        keyText = keyText.Substring(0, KeySize)
                    ElseIf keyText.Length < KeySize Then
                        keyText = keyText.PadRight(KeySize, Chr(32))
                    End If
                End If

                Dim encoding As Encoding = Encoding.ASCII
                ' Encoding.ASCII gives one byte per character, turning non-ASCII characters into
                ' '?', so Key is exactly KeySize bytes long.
                Key = encoding.GetBytes(keyText)
            End Set
            Get
                Return m_KeyString
            End Get
        End Property

        Dim Key As Byte()

        Public Function Encrypt(ByVal orgText As String) As String
            ' UTF-16 bytes; Decrypt must read with the same UnicodeEncoding.
            Dim codec As New System.Text.UnicodeEncoding
            Dim bytes As Byte() = codec.GetBytes(orgText)

            Dim encText As String

            Dim enMemoryStream As New MemoryStream
            'CryptoStream を使用するために暗号化処理オブジェクトの取得が必要
            Dim encStream As New CryptoStream(enMemoryStream, RijManaged.CreateEncryptor(Key, IV), CryptoStreamMode.Write)

            ' 暗号化データの書込み -------------------------------------------
            ' この段階で変換処理されます
            encStream.Write(bytes, 0, bytes.Length)
            ' Writes the final padded block; without it the last partial block would be missing.
            encStream.FlushFinalBlock()

            ' CryptoStream オブジェクトを閉じます
            encStream.Close()

            'バイト配列の取得
            Dim encBytes As Byte() = enMemoryStream.ToArray
            '配列を Base64 の文字列に変換
            encText = Convert.ToBase64String(encBytes)

            '目的のMemoryStreamオブジェクトを閉じる
            enMemoryStream.Close()

            Return encText
        End Function

        Public Function Decrypt(ByVal encText As String) As String
            Dim orgText As String

            ' Throws FormatException when encText isn't valid Base64.
            Dim deBytes As Byte() = Convert.FromBase64String(encText)
            Dim deMemoryStream As New MemoryStream(deBytes, 0, deBytes.Length)
            Dim deStream As New CryptoStream(deMemoryStream, RijManaged.CreateDecryptor(Key, IV), CryptoStreamMode.Read)
            Dim deStreamReader As New StreamReader(deStream, New System.Text.UnicodeEncoding)

            ' CryptoStream クラスを使用した復号化 -----------------------------------
            ' この ReadToEnd の段階で復号化されます
            orgText = deStreamReader.ReadToEnd()

            ' CryptoStream オブジェクトを閉じます
            deStreamReader.Close()
            deStream.Close()

            Return orgText
        End Function

    End Class

End Namespace
