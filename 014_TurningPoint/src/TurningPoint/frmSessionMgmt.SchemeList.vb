' Imports user-picked .tpx scheme files into the "Export Schemes" folder under m_sMyDocs, lists
' the schemes in that folder, and turns the selection in QnAView into export flags. LoadSchemes
' drives the import: for each picked file it calls CopySession and then CopyScheme, and calls
' FillSchemes only after all copies, so the list is rebuilt once. CopyScheme and FillSchemes build
' the same folder path, and only FillSchemes creates the folder when it is missing. The QnAView
' handler rebuilds the m_tGroups flags from scratch on every selection change and sets m_bChanged.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports TurningPoint.ControlModule
Imports TurningPoint.TPSessionManagementOther

#End Region

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form


#Region "New Controls"

#End Region

#Region "Import Export Schemes"

    Private Sub LoadSchemes()
        Try

            OpenFileDialog1.Title = DISPLAYTEXT("LdSchemesTPExp")
            OpenFileDialog1.DefaultExt = ".tpx"
            OpenFileDialog1.Filter = DISPLAYTEXT("LdSchemesTPScheme") & " (*.tpx)|*.tpx"
            OpenFileDialog1.FilterIndex = 0
            OpenFileDialog1.InitialDirectory = Environment.GetFolderPath _
            (Environment.SpecialFolder.Personal)
            ' On Cancel the default cursor is restored and the method returns without copying
            ' anything.
            Dim r As DialogResult = OpenFileDialog1.ShowDialog
            If r = DialogResult.Cancel Then
                Cursor = Cursors.Default
                Exit Sub
            End If
            Dim arrSchemeFiles() As String
            Dim schemeFile As String
            Dim s As Long
            Dim SchemeName As String
            arrSchemeFiles = OpenFileDialog1.FileNames()
            ' A UBound of 0 means exactly one file was picked; its scheme name is the text after
            ' the last backslash, so C:\x\A.tpx gives A.tpx.
            If UBound(arrSchemeFiles) = 0 Then
                SchemeName = OpenFileDialog1.FileName
                SchemeName = SchemeName.Substring(SchemeName.LastIndexOf("\") + 1)
                CopySession(arrSchemeFiles(0), SchemeName)
                CopyScheme(arrSchemeFiles(0), SchemeName)
                FillSchemes()
                schemeFile = OpenFileDialog1.FileName
            Else
                For s = 0 To UBound(arrSchemeFiles)
                    SchemeName = arrSchemeFiles(s)
                    SchemeName = SchemeName.Substring(SchemeName.LastIndexOf("\") + 1)
                    CopySession(arrSchemeFiles(s), SchemeName)
                    ' When more than one entry is returned, each entry is already a full path
                    ' and is copied under its own file name.
                    CopyScheme(arrSchemeFiles(s), SchemeName)

                    If s = 1 Then
                        schemeFile = arrSchemeFiles(s)
                    End If
                Next
                FillSchemes()
            End If
        Catch ex As Exception
            ' Any failure in the import lands here; one specific error number ends the method
            ' silently, and every other number is logged with its description and then cleared.
            If Err.Number <> 32755 Then
                LogNewEvent("LoadSchemes " & Err.Number & " - " & Err.Description)
            Else
                Exit Sub
            End If
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Copies SourcePath into the Export Schemes folder without replacing an existing scheme: while
    ''' the target name is taken, the "copy of" display text is prepended again. With A.tpx and
    ''' "&lt;prefix&gt; A.tpx" both present, the file is saved as "&lt;prefix&gt; &lt;prefix&gt;
    ''' A.tpx". The folder must already exist, because File.Copy throws when the destination
    ''' directory is missing.
    ''' </summary>
    Public Sub CopyScheme(ByVal SourcePath As String, ByVal SchemeName As String)
        If System.IO.File.Exists(m_sMyDocs & "\Export Schemes\" & SchemeName) Then

            Dim copied As Boolean = True
            Dim copyString As String
            copyString = DISPLAYTEXT("CpySessCpyOf") & " " & SchemeName
            ' The loop stops at the first name not found in the folder, and copyString keeps that
            ' name.
            While copied = True
                If System.IO.File.Exists(m_sMyDocs & "\Export Schemes\" & copyString) Then
                    copyString = DISPLAYTEXT("CpySessCpyOf") & " " & copyString
                Else
                    copied = False
                End If
            End While
            System.IO.File.Copy(SourcePath, TPSessionManagementOther.m_sMyDocs & "\Export Schemes\" & copyString, True)
        Else
            System.IO.File.Copy(SourcePath, TPSessionManagementOther.m_sMyDocs & "\Export Schemes\" & SchemeName, True)
        End If
    End Sub

    Private Sub FillSchemes()
        ' The list is cleared first so that repeated calls, such as after each import, show the
        ' folder contents without duplicates.
        SchemeView.Items.Clear()

        If Directory.Exists(TPSessionManagementOther.m_sMyDocs & "\Export Schemes") = False Then
            Directory.CreateDirectory(TPSessionManagementOther.m_sMyDocs & "\Export Schemes")
        End If
        Dim i As Integer
        Dim sa As String()
        sa = System.IO.Directory.GetFiles(TPSessionManagementOther.m_sMyDocs & "\Export Schemes")
        Dim lvi As System.Windows.Forms.ListViewItem
        For i = 0 To sa.Length - 1
            ' The Contains test ensures a dot exists, so LastIndexOf cannot return -1 and make
            ' Substring fail. The second test requires the text after the last dot to be exactly
            ' ".tpx", compared case-sensitively, so "a.tpx.bak" is skipped.
            If sa(i).Contains(".tpx") AndAlso sa(i).Substring(sa(i).LastIndexOf(".")) = ".tpx" Then
                lvi = SchemeView.Items.Add(sa(i).Substring(sa(i).LastIndexOf("\") + 1))
                ' The second column holds the file's creation time, converted to a string with the
                ' current culture's format.
                lvi.SubItems.Add(Convert.ToString(System.IO.File.GetCreationTime(sa(i))))
            End If
        Next

        'set current scheme label
        If SchemeView.SelectedItems.Count = 0 Then
            lblCurScheme.Text = DISPLAYTEXT("lblCurScheme")
        Else
            lblCurScheme.Text = SchemeView.SelectedItems(0).Text
        End If

        SchemeView.Refresh()
    End Sub


    Private Sub QnAView_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles QnAView.ItemChecked
    End Sub

    ''' <summary>
    ''' All five flags are cleared first, so deselecting an item turns its group off. An item's text
    ''' without its first character must equal one letter: "1Q" sets QnAInfo, while "1Qx" matches
    ''' nothing. An item with empty text would make Substring(1) throw.
    ''' </summary>
    Private Sub QnAView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QnAView.SelectedIndexChanged
        m_tGroups.QnAInfo = False
        m_tGroups.ParInfo = False
        m_tGroups.ResInfo = False
        m_tGroups.Scores = False
        m_tGroups.IncludeHeaders = False

        Dim i As Integer, tempText As String, typeText As String
        For i = 0 To QnAView.SelectedItems.Count - 1
            tempText = QnAView.SelectedItems(i).Text
            typeText = tempText.Substring(1)
            If typeText = "Q" Then
                m_tGroups.QnAInfo = True
            ElseIf typeText = "P" Then
                m_tGroups.ParInfo = True
            ElseIf typeText = "R" Then
                m_tGroups.ResInfo = True
            ElseIf typeText = "S" Then
                m_tGroups.Scores = True
            End If
        Next
        ' m_bChanged is set on every selection change, even when the resulting flags equal the
        ' previous ones.
        m_bChanged = True

    End Sub

#End Region


End Class
End Namespace
