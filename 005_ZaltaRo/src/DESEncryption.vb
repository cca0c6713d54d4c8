Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text

' The same class as 014's TurningPoint.DESEncryption (014 references this library, not the reverse).
''' <summary>
''' Class for encryption using DES (Data Encryption Standard)
''' </summary>
Friend Class DESEncryption
    Private m_des As New DESCryptoServiceProvider
    Private m_utf8 As New UTF8Encoding
    Private m_key As Byte()
    Private m_iv As Byte()

    ''' <summary>
    ''' Encrypts data
    ''' </summary>
    ''' <param name="input">Data to encrypt</param>
    ''' <returns>Encrypted data</returns>
    Public Function Encrypt(ByVal input As Byte()) As Byte()
        Return Transform(input, m_des.CreateEncryptor(m_key, m_iv))
    End Function

    ''' <summary>
    ''' Decrypts data
    ''' </summary>
    ''' <param name="input">Data to be decrypted</param>
    ''' <returns>Decrypted data</returns>
    Public Function Decrypt(ByVal input As Byte()) As Byte()
        Return Transform(input, m_des.CreateDecryptor(m_key, m_iv))
    End Function

    ''' <summary>
    ''' Encrypts string
    ''' </summary>
    ''' <param name="text">String to encrypt</param>
    ''' <returns>Encrypted string</returns>
    Public Function Encrypt(ByVal text As String) As String
        Dim input() As Byte = m_utf8.GetBytes(text)
        Dim output() As Byte = Transform(input, _
           m_des.CreateEncryptor(m_key, m_iv))
        Return Convert.ToBase64String(output)
    End Function

    ''' <summary>
    ''' Decrypts string
    ''' </summary>
    ''' <param name="text">String to be decrypted</param>
    ''' <returns>Decrypted string</returns>
    Public Function Decrypt(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then
            Return ""
        End If
        Dim input() As Byte = Convert.FromBase64String(text)
        Dim output() As Byte = Transform(input, _
           m_des.CreateDecryptor(m_key, m_iv))
        Return m_utf8.GetString(output)
    End Function

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="key">Encryption key</param>
    ''' <param name="iv">Encryption IV</param>
    Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
        m_key = key
        m_iv = iv
    End Sub

    Private Function Transform(ByVal input() As Byte, _
       ByVal CryptoTransform As ICryptoTransform) As Byte()
        ' create the necessary streams
        Dim memStream As MemoryStream = New MemoryStream
        Dim cryptStream As CryptoStream = New CryptoStream(memStream, _
           CryptoTransform, CryptoStreamMode.Write)
        ' transform the bytes as requested
        cryptStream.Write(input, 0, input.Length)
        cryptStream.FlushFinalBlock()
        ' Read the memory stream and convert it back into byte array
        memStream.Position = 0
        Dim result(CInt(memStream.Length - 1)) As Byte
        memStream.Read(result, 0, result.Length)
        ' close and release the streams
        memStream.Close()
        cryptStream.Close()
        ' hand back the transformed buffer
        Return result
    End Function
End Class
