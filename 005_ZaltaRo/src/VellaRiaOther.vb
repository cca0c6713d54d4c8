''' <summary>
''' Shared state of the activation and proxy forms: the all-users data folder, the proxy settings
''' in use (kept in memory, written to user.xml by the activation wizard) and the DES that
''' protects the proxy credentials.
''' </summary>
Module VellaRiaOther
    Public Structure ProxyInfo
        Public gAutodetect As String
        Public gAddress As String
        Public gPort As String
        ''' <summary>user||password||domain, DES-encrypted.</summary>
        Public gAuth As String
    End Structure

    Public COMMONAPPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\AlvaTra\DraleZa"
    Public m_ProxyInfo As ProxyInfo

    'Encryption Key
    Private ReadOnly bKey() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}
    'Encryption IV
    Private ReadOnly bIV() As Byte = {8, 7, 6, 5, 4, 3, 2, 1}
    Public DES As New DESEncryption(bKey, bIV)
End Module
