''' <summary>
''' What the add-in calls: the activation wizard for the connected receivers, and the licence
''' information read from their user areas.
''' </summary>
Public Class ZaltaRo
    ''' <summary>Devices that may poll when no receiver holds a licence.</summary>
    Private Const UNLICENSEDCAPACITY As Integer = 5

    Public Sub New(ByVal oRIAPI As PriteRo.PriteRo)
        m_oRIAPI = oRIAPI
    End Sub

    ''' <summary>Shows the activation wizard; True when a licence was written to a receiver.</summary>
    Public Function ActivateLicense() As Boolean
        m_bSuccess = False
        m_oSerialToActivate = ""
        Dim oFrm As New frmActivate
        oFrm.ShowDialog()
        oFrm.Dispose()
        Return m_bSuccess
    End Function

    ''' <summary>The licence part of each licensed receiver's user area, or NA.</summary>
    Public ReadOnly Property LicenseCode() As String
        Get
            Dim sCodes As New List(Of String)
            For Each sArea As String In LicensedUserAreas()
                sCodes.Add(sArea.Substring(6, 11))
            Next
            If sCodes.Count = 0 Then Return "NA"
            Return String.Join(", ", sCodes.ToArray())
        End Get
    End Property

    ''' <summary>Sum of the licensed receivers' device counts; 5 when none is licensed.</summary>
    Public ReadOnly Property Capacity() As String
        Get
            Dim iCapacity As Integer = 0
            Dim iTemp As Integer
            For Each sArea As String In LicensedUserAreas()
                iTemp = CInt(Val(GetValue(sArea.Substring(6, 5))))
                If iTemp = 0 Then Return Integer.MaxValue.ToString 'a count of 0 is unlimited
                iCapacity += iTemp
            Next
            If iCapacity = 0 Then iCapacity = UNLICENSEDCAPACITY
            Return iCapacity.ToString
        End Get
    End Property

    ''' <summary>The expiry field of the licensed user areas ("000" is none), or NA.</summary>
    Public ReadOnly Property ExpirationDate() As String
        Get
            For Each sArea As String In LicensedUserAreas()
                If sArea.Substring(14, 3) <> "000" Then Return sArea.Substring(14, 3)
            Next
            Return "NA"
        End Get
    End Property
End Class
