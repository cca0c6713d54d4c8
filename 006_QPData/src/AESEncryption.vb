' Wraps a RijndaelManaged instance to encrypt and decrypt either raw byte arrays or strings, where
' strings travel as UTF-8 bytes and ciphertext as Base64 text. The key and IV are fixed at
' construction, either generated or supplied, and every call reuses that pair. All four public
' methods build an encryptor or decryptor and hand it to Transform, which writes the input through
' a CryptoStream into memory and copies the result out.
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Friend Class AESEncryption
   Private m_AES As New RijndaelManaged
   Private m_utf8 As New System.Text.UTF8Encoding
   Private m_key() As Byte
   Private m_iv() As Byte

   Public ReadOnly Property IV() As Byte()
      Get
         Return m_iv
      End Get
   End Property

   Public ReadOnly Property Key() As Byte()
      Get
         Return m_key
      End Get
   End Property

   Public Sub New()
      m_AES.GenerateKey()
      m_AES.GenerateIV()
      m_key = m_AES.Key
      m_iv = m_AES.IV
   End Sub

   ''' <summary>
   ''' The arrays are kept by reference, so later changes the caller makes to them change what this
   ''' instance uses.
   ''' </summary>
   Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
      m_key = key
      m_iv = iv
   End Sub

   Public Function Encrypt(ByVal input() As Byte) As Byte()
      Return Transform(input, m_AES.CreateEncryptor(m_key, m_iv))
   End Function

   Public Function Decrypt(ByVal input() As Byte) As Byte()
      Return Transform(input, m_AES.CreateDecryptor(m_key, m_iv))
   End Function

   Public Function Encrypt(ByVal text As String) As String
      Dim input() As Byte = m_utf8.GetBytes(text)

      Return Convert.ToBase64String(Transform(input, m_AES.CreateEncryptor(m_key, m_iv)))
   End Function

   ''' <summary>
   ''' Expects the Base64 text that Encrypt(String) produces with the same key and IV.
   ''' </summary>
   Public Function Decrypt(ByVal text As String) As String
      Dim input() As Byte = Convert.FromBase64String(text)
      Dim output() As Byte = Transform(input, m_AES.CreateDecryptor(m_key, m_iv))

      Return m_utf8.GetString(output, 0, output.Length)
   End Function

   Private Function Transform(ByVal input() As Byte, ByVal CryptoTransform As ICryptoTransform) As Byte()
      Dim memStream As New MemoryStream

      Dim cryptStream As New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)

      cryptStream.Write(input, 0, input.Length)
      ' FlushFinalBlock writes the padded last block, so without it the final block of output
      ' would be missing.
      cryptStream.FlushFinalBlock()

      memStream.Position = 0

      ' A VB array bound is the last index, so Length - 1 gives an array of exactly Length bytes.
      Dim result(CInt(memStream.Length - 1)) As Byte

      memStream.Read(result, 0, result.Length)
      memStream.Close()
      cryptStream.Close()

      Return result
   End Function
End Class
