''' <summary>
''' State of one activation (the receivers, the one chosen, the result, the proxy used) and the
''' reading of licence codes and receiver user areas.
''' </summary>
Public Module TT_LicenseActivate
    ''' <summary>The receivers the wizard activates, handed in by ZaltaRo.New.</summary>
    Friend m_oRIAPI As PriteRo.PriteRo
    ''' <summary>Serial number of the receiver chosen in the wizard's device list.</summary>
    Friend m_oSerialToActivate As String = ""
    ''' <summary>Set by frmActivate once a licence has been written.</summary>
    Friend m_bSuccess As Boolean
    Friend m_oProxySettings As System.Net.IWebProxy
    ''' <summary>
    ''' Address of the activation page, DES-encrypted. Its value is not part of this source, so
    ''' the web route's request fails and the activation is refused.
    ''' </summary>
    Friend ACTCHK As String

    Friend Structure CodeInfo
        ''' <summary>Number of response devices; 0 stands for unlimited.</summary>
        Public Capacity As Integer
        ''' <summary>One character kept in the user area after the code's "A" ("V" turns on vLinks in the add-in).</summary>
        Public Special As String
    End Structure

    ''' <summary>
    ''' Reads a 16-character licence code (without dashes): characters 4 to 8 hold the device count
    ''' (the same five characters the user area keeps after the serial), character 14 the special flag.
    ''' </summary>
    Friend Function ReadLicenseCode(ByVal sLC As String) As CodeInfo
        Dim ci As New CodeInfo
        ci.Capacity = CInt(Val(GetValue(sLC.Substring(3, 5))))
        ci.Special = sLC.Substring(13, 1)
        Return ci
    End Function

    ''' <summary>
    ''' Reading starts at the first character found in A-J. Characters at odd positions from there
    ''' become their index in A-J, and those at even positions are copied ("xB3D2" gives 1332).
    ''' </summary>
    Friend Function GetValue(ByVal Code As String) As String
        Dim i As Integer
        Dim iCount As Integer = 1
        Dim sID As String = "ABCDEFGHIJ"
        Dim sDevices As String = ""
        Dim bBlankFound As Boolean = False

        For i = 1 To Code.Length
            If InStr(sID, Code.Substring(i - 1, 1)) <> 0 Or bBlankFound Then
                bBlankFound = True
                If iCount Mod 2 <> 0 Then
                    sDevices = sDevices & sID.IndexOf(Code.Substring(i - 1, 1))
                Else
                    sDevices = sDevices & Code.Substring(i - 1, 1)
                End If
                iCount = iCount + 1
            End If
        Next

        GetValue = Val(sDevices).ToString()
    End Function

    ''' <summary>
    ''' The check value written with a user area (as the receiver layer computes it): MD5 of the
    ''' character-code sum followed by the text, in hex, last character moved to the front.
    ''' </summary>
    Friend Function GenKey(ByVal NewValue As String) As String
        Dim bTmp() As Byte
        Dim idx As Integer

        Dim Base As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim sTmp As Integer = 0
        For idx = 0 To NewValue.Length - 1
            sTmp += Asc(NewValue.Substring(idx, 1))
        Next idx
        bTmp = Base.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sTmp.ToString & NewValue))
        Dim strBuilder As New System.Text.StringBuilder(32)
        For idx = 0 To bTmp.Length - 1
            strBuilder.AppendFormat("{0,2:X2}", bTmp(idx))
        Next idx
        Return strBuilder.ToString.Substring(strBuilder.ToString.Length - 1, 1) & _
            strBuilder.ToString.Substring(0, strBuilder.ToString.Length - 1)
    End Function

    ''' <summary>
    ''' The user areas of the connected receivers that hold a licence: serial (6), device count (5),
    ''' "A", special flag, lab flag, "000", "/" - as frmActivate writes them and the add-in reads them.
    ''' </summary>
    Friend Function LicensedUserAreas() As List(Of String)
        Dim oAreas As New List(Of String)
        Dim sArea As String
        If m_oRIAPI Is Nothing Then Return oAreas
        For i As Integer = 0 To m_oRIAPI.Count - 1
            sArea = m_oRIAPI.UserArea(i)
            If Not sArea Is Nothing AndAlso sArea.Length > 17 AndAlso sArea.Length <= 32 AndAlso sArea.Substring(17, 1) = "/" Then
                oAreas.Add(sArea)
            End If
        Next
        Return oAreas
    End Function
End Module
