' Provides a DES helper for byte arrays and Base64 text, plus a probe that requests a URL to
' report whether the server answers and whether its TLS certificate passed validation. IsAlive and
' HasValidSSLCert each build a fresh LMSUtil, so the per-instance flags start clean. DoIsAlive
' installs ValidateAll as the certificate callback, and ValidateAll records its verdict in
' validSSL, which HasValidSSLCert reads once the request ends. IsRequestTo lets callback code
' match a request to one configured server.
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.IO


Namespace TurningPoint
Namespace LMS
    Namespace Common
        ''' <summary>
        ''' Keeps one key and IV for its lifetime and sends every call through Transform; DES needs
        ''' both to be 8 bytes, or creating the encryptor or decryptor throws.
        ''' </summary>
        Friend Class KPAE
            Private m_des As New System.Security.Cryptography.DESCryptoServiceProvider
            Private m_utf8 As New System.Text.UTF8Encoding
            Private m_key() As Byte
            Private m_iv() As Byte

            Sub New(ByVal key() As Byte, ByVal iv() As Byte)
                m_key = key
                m_iv = iv
            End Sub
            Function Encrypt(ByVal input() As Byte) As Byte()
                Return Transform(input, m_des.CreateEncryptor(m_key, m_iv))
            End Function
            Function Decrypt(ByVal input() As Byte) As Byte()
                Return Transform(input, m_des.CreateDecryptor(m_key, m_iv))
            End Function
            ''' <summary>
            ''' UTF-8 bytes are encrypted and returned as Base64 so the result is printable; Decrypt
            ''' expects that same Base64 form and throws FormatException on anything else.
            ''' </summary>
            Function Encrypt(ByVal text As String) As String
                Dim input() As Byte = m_utf8.GetBytes(text)
                Dim output() As Byte = Transform(input, m_des.CreateEncryptor(m_key, m_iv))
                Return Convert.ToBase64String(output)
            End Function
            Function Decrypt(ByVal text As String) As String
                Dim input() As Byte = Convert.FromBase64String(text)
                Dim output() As Byte = Transform(input, m_des.CreateDecryptor(m_key, m_iv))
                Return m_utf8.GetString(output)
            End Function
            ''' <summary>
            ''' Pushes the whole input through a write-mode CryptoStream into memory and copies the
            ''' bytes out. With the default CBC mode and PKCS7 padding, encrypting 5 bytes gives 8
            ''' and encrypting 8 gives 16, because a full block still gets a padding block.
            ''' </summary>
            Private Function Transform(ByVal input() As Byte, ByVal CryptoTransform As System.Security.Cryptography.ICryptoTransform) As Byte()
                Dim memStream As New MemoryStream
                Dim streamOut As New System.Security.Cryptography.CryptoStream(memStream, CryptoTransform, System.Security.Cryptography.CryptoStreamMode.Write)
                streamOut.Write(input, 0, input.Length)
                ' Emits the final padded block; without it the last block stays inside the
                ' transform and the output comes out short.
                streamOut.FlushFinalBlock()
                memStream.Position = 0
                Dim result(memStream.Length - 1) As Byte
                memStream.Read(result, 0, result.Length)
                memStream.Close()
                streamOut.Close()
                Return result
            End Function
        End Class

        Public Class LMSUtil
            Private validSSL As Boolean = True
            Private b_IsAlive As Boolean
            Sub New()
            End Sub
            Public Shared Function IsAlive(ByVal siteURL As String) As Boolean
                Dim lmsu As New LMSUtil
                Return lmsu.DoIsAlive(siteURL)
            End Function
            ''' <summary>
            ''' True when sender is a web request to the server that serverURL names (same host and
            ''' port): the adapters accept an invalid certificate only from their LMS server.
            ''' </summary>
            Public Shared Function IsRequestTo(ByVal sender As Object, ByVal serverURL As String) As Boolean
                Dim request As HttpWebRequest = TryCast(sender, HttpWebRequest)
                Dim serverUri As System.Uri = Nothing
                ' Short-circuits: a sender that is not an HttpWebRequest, or a serverURL that is
                ' not absolute, gives False before comparing. Hosts compare ignoring case, and
                ' Port falls back to the scheme default, so an https URL without a port matches a
                ' request on 443.
                Return request IsNot Nothing AndAlso System.Uri.TryCreate(serverURL, UriKind.Absolute, serverUri) AndAlso String.Equals(request.RequestUri.Host, serverUri.Host, StringComparison.OrdinalIgnoreCase) AndAlso request.RequestUri.Port = serverUri.Port
            End Function
            ''' <summary>
            ''' Only URLs starting with lowercase "https" are probed; anything else, Nothing
            ''' included, counts as valid. validSSL starts True, so a request that fails before the
            ''' callback runs still reports True.
            ''' </summary>
            Public Shared Function HasValidSSLCert(ByVal siteURL As String) As Boolean
                If siteURL IsNot Nothing AndAlso siteURL.StartsWith("https") Then
                    Dim lmsu As New LMSUtil
                    lmsu.DoIsAlive(siteURL)
                    Return lmsu.validSSL
                Else
                    Return True
                End If
            End Function
            ''' <summary>
            ''' True for a 200 response, or for a 400 that surfaces as a WebException, since either
            ''' shows the server answering; other statuses, a rejected certificate and non-web
            ''' failures such as a malformed URL give False.
            ''' </summary>
            Private Function DoIsAlive(ByVal siteURL As String) As Boolean
                ' This method relies on a hack that utilizes the RemoteCertificateValidationCallback infrastructure.
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf Me.ValidateAll
                b_IsAlive = False

                Dim urlRequest As HttpWebRequest
                Dim urlResponse As HttpWebResponse
                Try
                    urlRequest = HttpWebRequest.Create(siteURL)
                    urlResponse = urlRequest.GetResponse()
                    urlRequest.Abort()

                    If urlResponse.StatusCode = HttpStatusCode.OK Then
                        b_IsAlive = True
                    End If
                Catch ex As WebException
                    If urlResponse Is Nothing Then
                        urlResponse = ex.Response
                    End If
                    If Not urlResponse Is Nothing AndAlso urlResponse.StatusCode = HttpStatusCode.BadRequest Then
                        b_IsAlive = True
                    Else
                        b_IsAlive = False
                    End If
                    If urlResponse IsNot Nothing Then
                        urlResponse.Close()
                    End If
                Catch exc As Exception
                    b_IsAlive = False
                End Try

                Return b_IsAlive
            End Function
            Private Function ValidateAll(ByVal sender As Object, _
              ByVal certificate As X509Certificate, _
              ByVal chain As X509Chain, _
              ByVal sslPolicyErrors As SslPolicyErrors) _
            As Boolean
                ' Any policy error rejects the certificate, which aborts the request with a
                ' WebException carrying no response, so DoIsAlive also reports False.
                If sslPolicyErrors <> sslPolicyErrors.None Then
                    validSSL = False
                    Return False
                End If

                validSSL = True
                Return True
            End Function

        End Class

End Namespace
End Namespace
End Namespace
