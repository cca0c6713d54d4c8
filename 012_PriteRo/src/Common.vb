''' <summary>
''' The character maps of the keypads (a byte sent by a keypad -> its character): NXT keypads
''' send Latin-1 codes, XR keypads the codes of the language's ANSI code page.
''' </summary>
Public Module Common
    Public caNXTMap() As Char = New Char() {}
    Public caXRMap() As Char = New Char() {}

    Public Sub BuildCharacterMappings()
        Dim i As Integer
        caNXTMap = New Char(255) {}
        For i = 0 To 255
            caNXTMap(i) = ChrW(i)
        Next i
        caXRMap = caNXTMap
    End Sub

    ''' <summary>The XR map of a language (a culture name such as "de-DE"); Latin-1 for others.</summary>
    Public Function GetXRMap(ByVal Language As String) As Char()
        Dim oEncoding As System.Text.Encoding
        Try
            oEncoding = System.Text.Encoding.GetEncoding(New System.Globalization.CultureInfo(Language).TextInfo.ANSICodePage)
        Catch ex As Exception
            Return caXRMap
        End Try
        Dim bCodes(255) As Byte
        Dim i As Integer
        For i = 0 To 255
            bCodes(i) = CByte(i)
        Next i
        Return oEncoding.GetChars(bCodes)
    End Function
End Module
