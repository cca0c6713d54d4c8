Imports TurningPoint
Imports System.Windows.Forms.Form

Namespace TurningPoint
''' <summary>
''' Dialog for choosing which standards sets are kept in the local standards folder. The constructor
''' marks checkboxes from the files already on disk and enables those the web service offers. Done
''' then downloads newly checked sets and deletes unchecked ones.
''' </summary>
Public Class StandardsSelection
    ''' <summary>
    ''' The web service address is read once from application settings. The constructor's
    ''' EnableStandards call uses the initial value, so a caller that changes this field after
    ''' construction affects only the downloads made when Done is clicked.
    ''' </summary>
    Public m_sStandardsURL As String = My.MySettings.Default.TurningPoint_WSStandards_StandardsDownload
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
        ' LoadStandards runs before EnableStandards, so a standard already on disk shows as
        ' checked even if the service does not list it and its box stays disabled.
        LoadStandards()
        EnableStandards()
    End Sub
    ''' <summary>
    ''' Each caption is looked up in DISPLAYTEXT by key, so the labels follow the current display
    ''' language rather than designer text.
    ''' </summary>
    Private Sub SetFormText()
        btnDeselectAll.Text = DISPLAYTEXT.Item("DeselectAll")
        btnSelectAll.Text = DISPLAYTEXT.Item("SakaiExp-SelAll")
        btnDone.Text = DISPLAYTEXT.Item("Done")

        Me.Text = DISPLAYTEXT.Item("Standards-StandardsSelection")
    End Sub
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ' The downloads and deletions run synchronously on the UI thread before the form closes,
        ' so the dialog stays visible, with only the progress bar moving, until every standard is
        ' processed.
        AddRemoveStandards()
        Me.Close()
    End Sub
    Public Overrides Property RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return MyBase.RightToLeft
        End Get
        Set(ByVal value As System.Windows.Forms.RightToLeft)
            ' Language.RTLAlignContainer is applied to the form before the base value is stored,
            ' so it runs on every assignment, even when the value does not change.
            Language.RTLAlignContainer(Me)
            MyBase.RightToLeft = value
        End Set
    End Property

    ''' <summary>
    ''' Walks every checkbox in pnlStandards and reconciles it with the standards folder. A checked
    ''' box with no matching file is downloaded if enabled, and an unchecked box has its files
    ''' deleted. A single error box is shown at the end if any download failed.
    ''' </summary>
    Private Sub AddRemoveStandards()
        Dim oCheckBoxCtrl As CheckBox
        Dim oCtrl As Control
        Dim sAbbrev As String = ""
        Dim sStandardsDirectory As String
        Dim bStandardExist As Boolean = False
        ' Once a download fails this stays False, so no later checked standard is downloaded in
        ' the same pass.
        Dim bDownload As Boolean = True

        ' The bar's scale allows 5 + 5 for setup and 1 per panel control, with 5 to spare. With 56
        ' controls, Maximum is 71, the loop leaves the value at 66, and it is then set to 71 at
        ' the end.
        oProgressbar.Maximum = pnlStandards.Controls.Count + 15
        oProgressbar.Value = 5
        ' The repeated Refresh calls repaint the bar immediately, because the long-running loop
        ' keeps the message loop from painting.
        oProgressbar.Refresh()
        Panel1.Refresh()
        Me.Refresh()

        ' One service proxy is created here and passed to every DownloadStandards call in the
        ' loop.
        Dim oStandardsWS As New WSStandards.StandardsDownload
        oStandardsWS.Url = m_sStandardsURL
        oProgressbar.Value = oProgressbar.Value + 5
        oProgressbar.Refresh()
        Panel1.Refresh()
        Me.Refresh()

        For Each oCtrl In pnlStandards.Controls
            oProgressbar.Value = oProgressbar.Value + 1
            oProgressbar.Refresh()
            Panel1.Refresh()
            Me.Refresh()
            ' This is an exact type comparison, so only plain CheckBox controls are handled. Other
            ' controls, including any CheckBox subclass, are skipped but still advance the
            ' progress bar.
            If oCtrl.GetType Is GetType(CheckBox) Then

                'Turn checkbox into true control
                oCheckBoxCtrl = CType(oCtrl, CheckBox)
                'get state abbreviation
                sAbbrev = ""

                ' Maps a checkbox name to the two-letter code used as a file-name prefix and as
                ' the service's state code. This table must match the ones in LoadStandards and
                ' EnableStandards. A name not listed leaves sAbbrev empty.
                Select Case oCheckBoxCtrl.Name
                    Case "ckbCommonCore" : sAbbrev = "CC"
                    Case "ckbAlabama" : sAbbrev = "AL"
                    Case "ckbAlaska" : sAbbrev = "AK"
                    Case "ckbArizona" : sAbbrev = "AZ"
                    Case "ckbArkansas" : sAbbrev = "AR"
                    Case "ckbAustralia" : sAbbrev = "AU"
                    Case "ckbCalifornia" : sAbbrev = "CA"
                    Case "ckbCanada" : sAbbrev = "CN"
                    Case "ckbColorado" : sAbbrev = "CO"
                    Case "ckbConnecticut" : sAbbrev = "CT"
                    Case "ckbDC" : sAbbrev = "DC"
                    Case "ckbDelaware" : sAbbrev = "DE"
                    Case "ckbFlorida" : sAbbrev = "FL"
                    Case "ckbGeorgia" : sAbbrev = "GA"
                    Case "ckbHawaii" : sAbbrev = "HI"
                    Case "ckbIdaho" : sAbbrev = "ID"
                    Case "ckbIllinois" : sAbbrev = "IL"
                    Case "ckbIndiana" : sAbbrev = "IN"
                    Case "ckbIreland" : sAbbrev = "IE"
                    Case "ckbKansas" : sAbbrev = "KS"
                    Case "ckbKentucky" : sAbbrev = "KY"
                    Case "ckbLouisiana" : sAbbrev = "LA"
                    Case "ckbMaine" : sAbbrev = "ME"
                    Case "ckbMaryland" : sAbbrev = "MD"
                    Case "ckbMassachusetts" : sAbbrev = "MA"
                    Case "ckbMichigan" : sAbbrev = "MI"
                    Case "ckbMinnesota" : sAbbrev = "MN"
                    Case "ckbMississippi" : sAbbrev = "MS"
                    Case "ckbMissouri" : sAbbrev = "MO"
                    Case "ckbMontana" : sAbbrev = "MT"
                    Case "ckbNebraska" : sAbbrev = "NE"
                    Case "ckbNevada" : sAbbrev = "NV"
                    Case "ckbNewHampshire" : sAbbrev = "NH"
                    Case "ckbNewJersey" : sAbbrev = "NJ"
                    Case "ckbNewMexico" : sAbbrev = "NM"
                    Case "ckbNewYork" : sAbbrev = "NY"
                    Case "ckbNorthCarolina" : sAbbrev = "NC"
                    Case "ckbNorthDakota" : sAbbrev = "ND"
                    Case "ckbOhio" : sAbbrev = "OH"
                    Case "ckbOklahoma" : sAbbrev = "OK"
                    Case "ckbOregon" : sAbbrev = "OR"
                    Case "ckbPennsylvania" : sAbbrev = "PA"
                    Case "ckbRhodeIsland" : sAbbrev = "RI"
                    Case "ckbSouthCarolina" : sAbbrev = "SC"
                    Case "ckbSouthDakota" : sAbbrev = "SD"
                    Case "ckbTennessee" : sAbbrev = "TN"
                    Case "ckbTexas" : sAbbrev = "TX"
                    Case "ckbUnitedKingdom" : sAbbrev = "UK"
                    Case "ckbUtah" : sAbbrev = "UT"
                    Case "ckbVermont" : sAbbrev = "VT"
                    Case "ckbVirginia" : sAbbrev = "VA"
                    Case "ckbWashington" : sAbbrev = "WA"
                    Case "ckbWestVirginia" : sAbbrev = "WV"
                    Case "ckbWisconsin" : sAbbrev = "WI"
                    Case "ckbWyoming" : sAbbrev = "WY"

                End Select
                'Add Standard 
                If oCheckBoxCtrl.Checked Then
                    'Now, should I just for hell of it check if file exists?


                    bStandardExist = False
                    ' The folder is listed again for every checked box, so files written by an
                    ' earlier download in this same loop are already seen.
                    sStandardsDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Standards)
                    If IO.Directory.Exists(sStandardsDirectory) Then
                        Dim asStandards() As String = IO.Directory.GetFiles(sStandardsDirectory)
                        Dim iStandardLoop As Integer = 0
                        Dim sCurrStandardAbbrev As String
                        For iStandardLoop = 0 To asStandards.Length - 1
                            ' A standard counts as present when any file name in the folder starts
                            ' with its code, ignoring case.
                            sCurrStandardAbbrev = IO.Path.GetFileName(asStandards(iStandardLoop)).Substring(0, 2).ToUpper()
                            If sCurrStandardAbbrev = sAbbrev Then
                                bStandardExist = True
                                Exit For
                            End If
                        Next
                    End If
                    If bStandardExist = False Then
                        ' Disabled boxes are never downloaded, even when checked, because only
                        ' enabled boxes correspond to standards the service reported.
                        If oCtrl.Enabled = True Then
                            If bDownload Then

                                bDownload = DownloadStandards(oStandardsWS, sAbbrev)
                            End If
                        End If
                    End If
                Else
                    ' Unchecked boxes are removed whether or not they are enabled. With an empty
                    ' sAbbrev nothing is deleted, because a two-character prefix never equals the
                    ' empty string.
                    RemoveStandards(sAbbrev)

                End If
            End If
        Next

        oProgressbar.Value = oProgressbar.Maximum
        oProgressbar.Refresh()
        Panel1.Refresh()
        Me.Refresh()
        If bDownload = False Then
            TPMessageBox(DISPLAYTEXT.Item("Standards-DownloadFail"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If
        oCtrl = Nothing
        oCheckBoxCtrl = Nothing
    End Sub
    ''' <summary>
    ''' Only enabled boxes are changed, so standards the service did not offer keep their current
    ''' state.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim oCheckBoxCtrl As CheckBox
        Dim oCtrl As Control

        For Each oCtrl In pnlStandards.Controls
            If oCtrl.GetType Is GetType(CheckBox) Then
                If oCtrl.Enabled Then
                    'Turn checkbox into true control
                    oCheckBoxCtrl = CType(oCtrl, CheckBox)
                    oCheckBoxCtrl.Checked = True
                End If
            End If
        Next

        oCtrl = Nothing
        oCheckBoxCtrl = Nothing
    End Sub
    ''' <summary>
    ''' Like Select All, this skips disabled boxes. A standard already on disk but not offered by
    ''' the service therefore stays checked and is not removed by Done.
    ''' </summary>
    Private Sub btnDeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeselectAll.Click
        Dim oCheckBoxCtrl As CheckBox
        Dim oCtrl As Control

        For Each oCtrl In pnlStandards.Controls
            If oCtrl.GetType Is GetType(CheckBox) Then
                If oCtrl.Enabled Then
                    'Turn checkbox into true control
                    oCheckBoxCtrl = CType(oCtrl, CheckBox)
                    oCheckBoxCtrl.Checked = False
                End If
            End If
        Next

        oCtrl = Nothing
        oCheckBoxCtrl = Nothing
    End Sub
    ''' <summary>
    ''' Checks the box for each file whose first two letters match a known code. Files with other
    ''' prefixes are ignored, and a missing folder leaves every box as designed.
    ''' </summary>
    Private Sub LoadStandards()
        Dim sStandardsDirectory As String
        Dim iLoop As Integer = 0

        sStandardsDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Standards)
        If IO.Directory.Exists(sStandardsDirectory) Then
            Dim asStandards() As String = IO.Directory.GetFiles(sStandardsDirectory)
            For iLoop = 0 To asStandards.Length - 1
                ' Several files sharing a prefix simply set the same box more than once.
                Select Case IO.Path.GetFileName(asStandards(iLoop)).Substring(0, 2).ToUpper()
                    Case "CC" : ckbCommonCore.Checked = True
                    Case "AL" : ckbAlabama.Checked = True
                    Case "AK" : ckbAlaska.Checked = True
                    Case "AZ" : ckbArizona.Checked = True
                    Case "AR" : ckbArkansas.Checked = True
                    Case "AU" : ckbAustralia.Checked = True
                    Case "CA" : ckbCalifornia.Checked = True
                    Case "CN" : ckbCanada.Checked = True
                    Case "CO" : ckbColorado.Checked = True
                    Case "CT" : ckbConnecticut.Checked = True
                    Case "DC" : ckbDC.Checked = True
                    Case "DE" : ckbDelaware.Checked = True
                    Case "FL" : ckbFlorida.Checked = True
                    Case "GA" : ckbGeorgia.Checked = True
                    Case "HI" : ckbHawaii.Checked = True
                    Case "ID" : ckbIdaho.Checked = True
                    Case "IL" : ckbIllinois.Checked = True
                    Case "IN" : ckbIndiana.Checked = True
                    Case "IE" : ckbIreland.Checked = True
                    Case "KS" : ckbKansas.Checked = True
                    Case "KY" : ckbKentucky.Checked = True
                    Case "LA" : ckbLouisiana.Checked = True
                    Case "ME" : ckbMaine.Checked = True
                    Case "MD" : ckbMaryland.Checked = True
                    Case "MA" : ckbMassachusetts.Checked = True
                    Case "MI" : ckbMichigan.Checked = True
                    Case "MN" : ckbMinnesota.Checked = True
                    Case "MS" : ckbMississippi.Checked = True
                    Case "MO" : ckbMissouri.Checked = True
                    Case "MT" : ckbMontana.Checked = True
                    Case "NE" : ckbNebraska.Checked = True
                    Case "NV" : ckbNevada.Checked = True
                    Case "NH" : ckbNewHampshire.Checked = True
                    Case "NJ" : ckbNewJersey.Checked = True
                    Case "NM" : ckbNewMexico.Checked = True
                    Case "NY" : ckbNewYork.Checked = True
                    Case "NC" : ckbNorthCarolina.Checked = True
                    Case "ND" : ckbNorthDakota.Checked = True
                    Case "OH" : ckbOhio.Checked = True
                    Case "OK" : ckbOklahoma.Checked = True
                    Case "OR" : ckbOregon.Checked = True
                    Case "PA" : ckbPennsylvania.Checked = True
                    Case "RI" : ckbRhodeIsland.Checked = True
                    Case "SC" : ckbSouthCarolina.Checked = True
                    Case "SD" : ckbSouthDakota.Checked = True
                    Case "TN" : ckbTennessee.Checked = True
                    Case "TX" : ckbTexas.Checked = True
                    Case "UK" : ckbUnitedKingdom.Checked = True
                    Case "UT" : ckbUtah.Checked = True
                    Case "VT" : ckbVermont.Checked = True
                    Case "VA" : ckbVirginia.Checked = True
                    Case "WA" : ckbWashington.Checked = True
                    Case "WV" : ckbWestVirginia.Checked = True
                    Case "WI" : ckbWisconsin.Checked = True
                    Case "WY" : ckbWyoming.Checked = True
                End Select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Asks the web service which standards it offers and enables the matching boxes. This method
    ''' only ever sets Enabled to True.
    ''' </summary>
    Private Sub EnableStandards()

        Dim oStandardsWS As New WSStandards.StandardsDownload
        Dim oStandard() As WSStandards.TTStandardInfo
        Dim I As Integer
        Try
            oStandardsWS.Url = m_sStandardsURL
            ' AvailableStandards is a remote call made from the constructor, so opening the form
            ' waits for the service to answer.
            oStandard = oStandardsWS.AvailableStandards()

            For I = 0 To oStandard.Length - 1
                ' State codes are uppercased, so the service may return them in any case.
                Select Case oStandard(I).StateCode.ToUpper
                    Case "CC" : ckbCommonCore.Enabled = True
                    Case "AL" : ckbAlabama.Enabled = True
                    Case "AK" : ckbAlaska.Enabled = True
                    Case "AZ" : ckbArizona.Enabled = True
                    Case "AR" : ckbArkansas.Enabled = True
                    Case "AU" : ckbAustralia.Enabled = True
                    Case "CA" : ckbCalifornia.Enabled = True
                    Case "CN" : ckbCanada.Enabled = True
                    Case "CO" : ckbColorado.Enabled = True
                    Case "CT" : ckbConnecticut.Enabled = True
                    Case "DC" : ckbDC.Enabled = True
                    Case "DE" : ckbDelaware.Enabled = True
                    Case "FL" : ckbFlorida.Enabled = True
                    Case "GA" : ckbGeorgia.Enabled = True
                    Case "HI" : ckbHawaii.Enabled = True
                    Case "ID" : ckbIdaho.Enabled = True
                    Case "IL" : ckbIllinois.Enabled = True
                    Case "IN" : ckbIndiana.Enabled = True
                    Case "IE" : ckbIreland.Enabled = True
                    Case "KS" : ckbKansas.Enabled = True
                    Case "KY" : ckbKentucky.Enabled = True
                    Case "LA" : ckbLouisiana.Enabled = True
                    Case "ME" : ckbMaine.Enabled = True
                    Case "MD" : ckbMaryland.Enabled = True
                    Case "MA" : ckbMassachusetts.Enabled = True
                    Case "MI" : ckbMichigan.Enabled = True
                    Case "MN" : ckbMinnesota.Enabled = True
                    Case "MS" : ckbMississippi.Enabled = True
                    Case "MO" : ckbMissouri.Enabled = True
                    Case "MT" : ckbMontana.Enabled = True
                    Case "NE" : ckbNebraska.Enabled = True
                    Case "NV" : ckbNevada.Enabled = True
                    Case "NH" : ckbNewHampshire.Enabled = True
                    Case "NJ" : ckbNewJersey.Enabled = True
                    Case "NM" : ckbNewMexico.Enabled = True
                    Case "NY" : ckbNewYork.Enabled = True
                    Case "NC" : ckbNorthCarolina.Enabled = True
                    Case "ND" : ckbNorthDakota.Enabled = True
                    Case "OH" : ckbOhio.Enabled = True
                    Case "OK" : ckbOklahoma.Enabled = True
                    Case "OR" : ckbOregon.Enabled = True
                    Case "PA" : ckbPennsylvania.Enabled = True
                    Case "RI" : ckbRhodeIsland.Enabled = True
                    Case "SC" : ckbSouthCarolina.Enabled = True
                    Case "SD" : ckbSouthDakota.Enabled = True
                    Case "TN" : ckbTennessee.Enabled = True
                    Case "TX" : ckbTexas.Enabled = True
                    Case "UK" : ckbUnitedKingdom.Enabled = True
                    Case "UT" : ckbUtah.Enabled = True
                    Case "VT" : ckbVermont.Enabled = True
                    Case "VA" : ckbVirginia.Enabled = True
                    Case "WA" : ckbWashington.Enabled = True
                    Case "WV" : ckbWestVirginia.Enabled = True
                    Case "WI" : ckbWisconsin.Enabled = True
                    Case "WY" : ckbWyoming.Enabled = True
                End Select
            Next
        Catch ex As Exception
            ' Any failure, whether a network error or a bad response, shows the download-failure
            ' message. Boxes already enabled before the exception stay enabled.
            TPMessageBox(DISPLAYTEXT.Item("Standards-DownloadFail"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        End Try
        oStandardsWS = Nothing
        oStandard = Nothing
    End Sub
    ''' <summary>
    ''' Asks the service for the download address of one standard and fetches it over HTTP into
    ''' memory. It then writes the data to a file named by the code in the standards folder, unzips
    ''' that file into the same folder and deletes it. It returns True on success and False on any
    ''' exception.
    ''' </summary>
    Private Function DownloadStandards(ByRef oWS As WSStandards.StandardsDownload, ByVal sAbbrev As String) As Boolean

        Dim sStandardsFile As String
        Dim iBytesread, iTotalBytesread As Integer
        Dim bpFileContents() As Byte
        Dim oHttpWebReq As System.Net.HttpWebRequest
        Dim oHttpWebRes As System.Net.HttpWebResponse = Nothing
        Dim oResponse As System.IO.Stream = Nothing
        Dim fsOutputfile As System.IO.FileStream = Nothing
        Dim sTmpStandardsFolder As String
        Try
            ' DownloadPath returns the address that is fetched next, not the file contents.
            sStandardsFile = oWS.DownloadPath(sAbbrev)
            oHttpWebReq = CType(System.Net.WebRequest.Create(sStandardsFile), System.Net.HttpWebRequest)
            oHttpWebRes = CType(oHttpWebReq.GetResponse(), System.Net.HttpWebResponse)

            oResponse = oHttpWebRes.GetResponseStream()
            ' ReDim with an upper bound of 10000000 gives 10,000,001 bytes, and iBytesread tracks
            ' the space left in the buffer.
            ReDim bpFileContents(10000000)

            iBytesread = bpFileContents.Length
            iTotalBytesread = 0

            ' Reads until the stream returns 0 bytes. When the buffer fills, its length doubles.
            ' For example, 10,000,001 bytes becomes 20,000,002, and the free space is reset to
            ' 10,000,001.
            Do While iBytesread > 0
                Dim nBytesRead As Integer = oResponse.Read(bpFileContents, iTotalBytesread, iBytesread)
                If (nBytesRead = 0) Then Exit Do
                iTotalBytesread += nBytesRead
                iBytesread -= nBytesRead
                If iBytesread = 0 Then
                    ReDim Preserve bpFileContents(bpFileContents.Length * 2 - 1)
                    iBytesread = bpFileContents.Length - iTotalBytesread
                End If
            Loop

            sTmpStandardsFolder = m_oSettings.GetPath(Settings.TurningPointPaths.Standards)

            ' The archive is named only by the code, with no extension, so its name also starts
            ' with that code until it is deleted below.
            fsOutputfile = New System.IO.FileStream(sTmpStandardsFolder & "\" & sAbbrev, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write)

            fsOutputfile.Write(bpFileContents, 0, iTotalBytesread)

            ' The streams are closed before extraction so the archive is not held open while it is
            ' unzipped and deleted.
            oResponse.Close()
            oHttpWebRes.Close()
            fsOutputfile.Close()
            ' Setting these to Nothing after closing means the Catch block below will not close
            ' them a second time if extraction fails.
            oHttpWebReq = Nothing
            oResponse = Nothing
            fsOutputfile = Nothing

            Try
                ' An exception from ExtractStandards still reaches the outer Catch, so the
                ' function returns False. The Finally block deletes the archive first in either
                ' case.
                ExtractStandards(sTmpStandardsFolder & "\" & sAbbrev, sTmpStandardsFolder)
            Finally
                IO.File.Delete(sTmpStandardsFolder & "\" & sAbbrev)
            End Try

        Catch ex As Exception
            ' Only the objects that were actually opened before the failure are closed.
            If oResponse IsNot Nothing Then oResponse.Close()
            If oHttpWebRes IsNot Nothing Then oHttpWebRes.Close()
            If fsOutputfile IsNot Nothing Then fsOutputfile.Close()
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Opens the archive with the zip component and extracts it into sDestination. Each failure is
    ''' raised as an IOException carrying the archive path, so DownloadStandards can report it.
    ''' </summary>
    Private Sub ExtractStandards(ByVal sFileToUnzip As String, ByVal sDestination As String)
        Dim oChilkatZip As New Chilkat.Zip()
        Try
            oChilkatZip.UnlockComponent("ZIP_UNLOCK_CODE_PLACEHOLDER")
            ' OpenZip reports failure by returning False rather than throwing, so the result is
            ' turned into an exception here.
            If Not oChilkatZip.OpenZip(sFileToUnzip) Then Throw New IO.IOException(sFileToUnzip)


            ' Unzip returns a negative value on failure, which is also turned into an exception.
            If oChilkatZip.Unzip(sDestination) < 0 Then Throw New IO.IOException(sFileToUnzip)

        Catch ex As Exception
            ' The archive is closed before the exception is rethrown, so the Finally block in
            ' DownloadStandards can delete the file.
            oChilkatZip.CloseZip()
            Throw
        End Try
        oChilkatZip.CloseZip()
        oChilkatZip = Nothing

    End Sub
    ''' <summary>
    ''' Deletes every file in the standards folder whose first two letters match sAbbrev, ignoring
    ''' case. This includes all files extracted for that standard that follow this naming.
    ''' </summary>
    Private Sub RemoveStandards(ByVal sAbbrev As String)
        Dim sStandardsDirectory As String
        Dim iStandardLoop As Integer = 0

        sStandardsDirectory = m_oSettings.GetPath(Settings.TurningPointPaths.Standards)
        If IO.Directory.Exists(sStandardsDirectory) Then
            Dim asStandards() As String = IO.Directory.GetFiles(sStandardsDirectory)

            For iStandardLoop = 0 To asStandards.Length - 1
                If (IO.Path.GetFileName(asStandards(iStandardLoop)).Substring(0, 2).ToUpper() = sAbbrev) Then
                    Try
                        ' A file that cannot be deleted is skipped silently, and the loop goes on
                        ' with the remaining files.
                        IO.File.Delete(asStandards(iStandardLoop))
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If

    End Sub
End Class
End Namespace
