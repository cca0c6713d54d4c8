' Lists the files of one extension in a directory and lets the user delete the selected ones. The
' constructor fills lstFiles with bare file names and leaves out the current participant list. It
' keeps the directory in m_sPath so btnDelete_Click can rebuild full paths. Pressing Delete on the
' form goes through the same click handler, so the confirmation prompt still applies.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Public Class frmDelete

    ''' <summary>
    ''' Directory the list was built from, set only when it exists; each selected name is joined to
    ''' it with a backslash when deleting.
    ''' </summary>
    Private m_sPath As String

    'pass in a string
    'create a listbox of files from this directory of type "file type" passed in...

    'Pass path to directory to view
    Public Sub New(ByVal Path As String, ByVal FileExtension As String)
        MyBase.New()

        InitializeComponent()
        RTLAlignForm(Me)

        SetFormText()

        If System.IO.Directory.Exists(Path) Then
            m_sPath = Path

            Dim sFullName, sShortName As String

            For Each sFullName In System.IO.Directory.GetFiles(Path)
                sShortName = IO.Path.GetFileName(sFullName)
                ' Files named after the active participant list, with either extension, are never
                ' offered, so the list in use cannot be picked from here.
                If sShortName <> (m_oToolBarMenus.ParticipantList & ".tpl") AndAlso sShortName <> (m_oToolBarMenus.ParticipantList & ".tpp") Then

                    If FileExtension = "tpl" Then 'Participant lists, check for both tpl and tpp
                        ' The test reads the last three characters in lowercase, so FileExtension
                        ' must be lowercase and without the dot; for example "Class.TPL" gives
                        ' "tpl" and matches, while "Class.tplx" gives "plx" and does not.
                        If sFullName.Substring(sFullName.Length - 3).ToLower = FileExtension OrElse _
                            sFullName.Substring(sFullName.Length - 3).ToLower = "tpp" Then
                            lstFiles.Items.Add(IO.Path.GetFileName(sFullName))
                        End If
                    Else
                        If sFullName.Substring(sFullName.Length - 3).ToLower = FileExtension Then
                            lstFiles.Items.Add(IO.Path.GetFileName(sFullName))
                        End If
                    End If

                End If
            Next sFullName

        End If

        ' When nothing is listed, nothing is preselected and the button stays disabled.
        If lstFiles.Items.Count > 0 Then
            lstFiles.SelectedIndex = 0
            btnDelete.Enabled = True
        Else
            btnDelete.Enabled = False
            Exit Sub
        End If

    End Sub

    Private Sub SetFormText()
        Me.Text = DISPLAYTEXT("Delete-TP")
        btnDelete.Text = DISPLAYTEXT("Delete-Delete")
        btnClose.Text = DISPLAYTEXT("Delete-Close")
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        If lstFiles.SelectedIndices.Count > 0 Then
            ' Any answer other than Yes abandons the whole deletion.
            If TPMessageBox(DISPLAYTEXT("Delete-DblChk"), DISPLAYTEXT("Delete-DblChkTitle"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If
        End If

        lstFiles.BeginUpdate()
        Try
            ' Walks the selected indices from last to first so that removing an item does not
            ' shift the indices still to be processed.
            For lngCount As Integer = (lstFiles.SelectedIndices.Count - 1) To 0 Step -1
                If lstFiles.SelectedItems(lngCount) <> (m_oToolBarMenus.ParticipantList & ".tpl") Then
                    Dim sFile As String = m_sPath & "\" & lstFiles.Items(lstFiles.SelectedIndices(lngCount))
                    Recycle(sFile)
                    lstFiles.Items.RemoveAt(lstFiles.SelectedIndices(lngCount))
                End If
            Next lngCount

        Catch ex As Exception

        End Try

        If lstFiles.Items.Count = 0 Then
            btnDelete.Enabled = False
        End If

        lstFiles.EndUpdate()
        ' Hands activation back to PPApp once the list has been updated.
        PPApp.Activate()
    End Sub

    Private Sub frmDelete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' The Delete key reuses the button handler, including its confirmation prompt.
            btnDelete_Click(btnDelete, New KeyEventArgs(Keys.Delete))
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
End Namespace
