' Lets the user search Performance Matters tests by grade level and subject and pick one, which
' callers read through SelectedTest after the form closes. The constructor gets the service
' adapter for the given LMS, and Load fills the grade list and subject combo from it. Find calls
' loadTests, which fetches descriptors for the checked grades and the chosen subject and stores
' each descriptor in its list item's Tag. Selecting a result copies that Tag into oSelectedTest
' and enables Select. Cancel clears it, so callers read Nothing when no test was chosen.
Imports TurningPoint.LMS.Services.PerformanceMatters

Namespace TurningPoint.LMS.Extended
Public Class frmFindPMTest

    ''' <summary>
    ''' Holds the chosen test. It is set from the result selection and cleared by Cancel or by a new
    ''' search that no longer contains it.
    ''' </summary>
    Private oSelectedTest As PMLMSGradebookDescriptor
    Private oLMS As API.ILMSDescriptor
    Private oPMService As PMServiceAdapter

    Sub New(ByVal lms As API.ILMSDescriptor)

        oLMS = lms
        ' The adapter is resolved before InitializeComponent, so it is ready when the Load handler
        ' runs.
        oPMService = Config.Registry().getLMSService(lms)

        ' This call is required by the designer.
        InitializeComponent()

        SetFormText()

    End Sub

    Public ReadOnly Property SelectedTest() As LMSGradebookDescriptor
        Get
            Return oSelectedTest
        End Get
    End Property

    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        oSelectedTest = Nothing
        Me.Close()
    End Sub

    Private Sub btnSelectTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectTest.Click
        ' Closes without clearing oSelectedTest, so SelectedTest returns the highlighted result.
        Me.Close()
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged

    End Sub

    Private Sub lstTestResults_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstTestResults.SelectedIndexChanged
        If lstTestResults.SelectedItems Is Nothing OrElse lstTestResults.SelectedItems.Count = 0 Then
            btnSelectTest.Enabled = False
            oSelectedTest = Nothing
            Exit Sub
        End If
        btnSelectTest.Enabled = True
        ' Only the first selected row counts, and its Tag holds the descriptor placed there by
        ' loadTests.
        oSelectedTest = lstTestResults.SelectedItems(0).Tag
    End Sub


    Private Sub frmFindPMTest_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Dim grades As List(Of PMServiceAdapter.Grade) = oPMService.getGradeLevels()
        If grades IsNot Nothing Then
            For i As Integer = 0 To grades.Count - 1
                lstGrades.Items.Add(grades(i))
                lstGrades.Sorted = False
            Next
        End If

        Dim pmSubjects As Hashtable = oPMService.getSubjects()
        If pmSubjects IsNot Nothing Then

            ' Hashtable key order is not defined, so subjects may appear in a different order from
            ' the one the service used.
            For Each key As String In pmSubjects.Keys
                cboSubject.Items.Add(New PMServiceAdapter.Subject(key, pmSubjects(key)))
            Next
        End If

    End Sub

    Private Sub lstGrades_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstGrades.SelectedIndexChanged

    End Sub

    Private Sub loadTests()

        ' Needs a highlighted grade and a chosen subject; otherwise the results list is left
        ' untouched.
        If lstGrades.SelectedItems.Count > 0 AndAlso cboSubject.SelectedIndex > -1 Then

            lstTestResults.Items.Clear()

            Dim lstGradeIDs = New List(Of String)
            ' The filter is built from the checked grades, not the highlighted one.
            For Each grade In lstGrades.CheckedItems
                lstGradeIDs.Add(grade.id)
            Next

            Dim hasFoundSelectionBefore As Boolean = False
            Dim gradeID = lstGrades.SelectedItem.Id

            Dim subjectID = cboSubject.SelectedItem.Id

            Dim pmTests = oPMService.getFilteredGradebookDescriptors(oLMS, Nothing, Nothing, lstGradeIDs, subjectID)

            Dim test As PMLMSGradebookDescriptor

            Dim listItem As ListViewItem
            For Each test In pmTests

                listItem = New ListViewItem(test.EntryName)

                ' Reselects the earlier choice when its EntryID reappears in the new results.
                If oSelectedTest IsNot Nothing AndAlso test.EntryID = oSelectedTest.EntryID Then
                    listItem.Selected = True
                    hasFoundSelectionBefore = True
                End If
                listItem.Tag = test
                lstTestResults.Items.Add(listItem)

            Next

            ' For example, if the test with EntryID 5 was chosen and the new search omits it, the
            ' selection is dropped and Select is disabled, so a test that is no longer listed
            ' cannot be returned.
            If hasFoundSelectionBefore = False Then
                btnSelectTest.Enabled = False
                oSelectedTest = Nothing
            End If

        End If


    End Sub

    Private Sub btnFindTests_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFindTests.Click
        loadTests()
    End Sub
    Private Sub SetFormText()
        Text = DISPLAYTEXT("LMSFindPMTest")

        lblSubject.Text = DISPLAYTEXT("Subject")
        lblGrade.Text = DISPLAYTEXT("Grade")

        groupFind.Text = DISPLAYTEXT("FindTestBy")
        groupResults.Text = DISPLAYTEXT("MatchingTests")

        btnCancel.Text = DISPLAYTEXT("Cancel")
        btnSelectTest.Text = DISPLAYTEXT("Slicing-Select")
        btnFindTests.Text = DISPLAYTEXT("FindTests")
    End Sub
End Class
End Namespace
