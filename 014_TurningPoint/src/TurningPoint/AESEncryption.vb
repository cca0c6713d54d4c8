' Encrypts and decrypts byte arrays or strings with Rijndael, using one key and IV held by the
' instance. Either constructor fixes that key and IV. Each Encrypt or Decrypt call builds a fresh
' transform from them and the current cipher mode, then runs it through the shared Transform
' helper. The string overloads wrap the byte path in UTF-8 and Base64, so Decrypt(String) accepts
' only text produced by Encrypt(String) under the same key, IV and mode.
Imports System
Imports System.Security
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Namespace TurningPoint

    <System.Runtime.InteropServices.ComVisible(False)> Friend Class AESEncryption
        Private m_AES As New RijndaelManaged

        Private m_utf8 As New UTF8Encoding

        Private m_key As Byte()

        Private m_iv As Byte()

        Public ReadOnly Property IV() As Byte()
            Get
                Return Me.m_iv
            End Get
        End Property


        Public ReadOnly Property Key() As Byte()
            Get
                Return Me.m_key
            End Get
        End Property

        ''' <summary>
        ''' Copies the randomly generated key and IV out so callers can read them through Key and IV
        ''' and pass them to the other constructor to decrypt later.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.m_AES.GenerateKey()
            Me.m_AES.GenerateIV()
            Me.m_key = Me.m_AES.Key
            Me.m_iv = Me.m_AES.IV
        End Sub 'New


        ''' <summary>
        ''' m_AES keeps its own default key here, but every transform is created with the supplied
        ''' key and IV, so those are the values that take effect.
        ''' </summary>
        Public Sub New(ByVal key As Byte(), ByVal iv As Byte())
            MyBase.New()
            Me.m_key = key
            Me.m_iv = iv
        End Sub 'New


        ''' <summary>
        ''' Mode is read when a transform is created, so the encrypting and decrypting sides must
        ''' select the same mode before their calls.
        ''' </summary>
        Public Sub UseECBChipher()
            Me.m_AES.Mode = CipherMode.ECB
        End Sub 'UseECBChipher


        Public Sub UseDefaultCipher()
            Me.m_AES.Mode = CipherMode.CBC
        End Sub 'UseDefaultCipher


        Public Function Encrypt(ByVal input As Byte()) As Byte()
            Return Me.Transform(input, Me.m_AES.CreateEncryptor(Me.m_key, Me.m_iv))
        End Function 'Encrypt


        Public Function Decrypt(ByVal input As Byte()) As Byte()
            Return Me.Transform(input, Me.m_AES.CreateDecryptor(Me.m_key, Me.m_iv))
        End Function 'Decrypt


        Public Function Encrypt(ByVal text As String) As String
            Dim input As Byte() = Me.m_utf8.GetBytes(text)
            Dim output As Byte() = Me.Transform(input, Me.m_AES.CreateEncryptor(Me.m_key, Me.m_iv))
            Return Convert.ToBase64String(output)
        End Function 'Encrypt


        Public Function Decrypt(ByVal text As String) As String
            Dim input As Byte() = Convert.FromBase64String(text)
            Dim output As Byte() = Me.Transform(input, Me.m_AES.CreateDecryptor(Me.m_key, Me.m_iv))
            Return Me.m_utf8.GetString(output, 0, output.Length)
        End Function 'Decrypt


        Private Function Transform(ByVal input As Byte(), ByVal CryptoTransform As ICryptoTransform) As Byte()
            ' create the necessary streams
            Dim memStream As New MemoryStream
            Dim cryptStream As New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)
            ' transform the bytes as requested
            cryptStream.Write(input, 0, input.Length)
            ' Processes the last buffered block with padding. Under the default PKCS7 padding and
            ' 16-byte block, a 5-byte input encrypts to 16 bytes and a 16-byte input to 32.
            cryptStream.FlushFinalBlock()
            ' Read the memory stream and convert it back into byte array
            memStream.Position = 0
            Dim result As Byte() = New Byte(CType(memStream.Length - 1, Integer)) {}
            memStream.Read(result, 0, result.Length)
            ' close and release the streams
            memStream.Close()
            cryptStream.Close()
            ' hand back the transformed buffer
            Return result
        End Function 'Transform

    End Class 'AESEncryption

End Namespace 'TurningPoint
