' Lets the user choose how to slice response data: by a whole question, by one answer of a
' question, or by a participant group. The chosen values are written straight into the shared
' m_oDataSlicing object as the user clicks, so Select only closes the form, while Cancel resets
' the selection before closing. On load, a tree of root, question and answer nodes is built, and
' AfterSelect later reads each node's image index to tell what kind of node was picked. The form
' fades to a quarter opacity shortly after the mouse leaves it and becomes opaque again when the
' mouse returns.
Namespace TurningPoint
Public Class frmSlicing
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' In right-to-left layouts the first two tree icons are mirrored so they match the flipped
        ' form.
        Language.RTLAlignForm(Me)
        If Me.RightToLeft = Windows.Forms.RightToLeft.Yes Then
            ImageList1.Images.Item(0) = Language.FlipImage(ImageList1.Images.Item(0))
            ImageList1.Images.Item(1) = Language.FlipImage(ImageList1.Images.Item(1))
        End If
        'Add any initialization after the InitializeComponent() call

        SetFormText()
    End Sub

#End Region

    Private Sub SetFormText()

        btnCancel.Text = DISPLAYTEXT("Cancel")
        btnSelect.Text = DISPLAYTEXT("Slicing-Select")
        lblNo.Text = DISPLAYTEXT("Slicing-NoQuesFnd")
        optQuestion.Text = DISPLAYTEXT("Slicing-QuesData")
        optGroups.Text = DISPLAYTEXT("Slicing-PartGroups")
        Me.Text = "TurningPoint - " & DISPLAYTEXT("Slicing-DataSlicing")
    End Sub

    Private Sub frmSlicing_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim j As Integer
        Dim nodA As TreeNode
        Dim nodQ As TreeNode
        Dim nodRoot As TreeNode
        Dim scrX As System.Windows.Forms.Screen

        scrX = GetScreen()

        ' Puts the form just below the show bar with its right edge 5 pixels inside the working
        ' area; for a working area at left 0 and width 1920 and a form 300 wide, Left is 1920 -
        ' 305 = 1615.
        If m_oShowbar.Moveable Then
            Me.Top = m_oShowbar.Height + 1
            Me.Left = scrX.WorkingArea.Left + scrX.WorkingArea.Width - (Me.Width + 5)
        Else
            Me.Top = m_oShowbar.Height + 1
            Me.Left = scrX.WorkingArea.Left + scrX.WorkingArea.Width - (Me.Width + 5)
        End If

        If m_oDataSlicing.Count > 0 Then
            QuesView.BeginUpdate()
            With QuesView.Nodes
                ' The root label carries the question count, using the singular wording only when
                ' the count is exactly 1.
                nodRoot = .Add(DISPLAYTEXT("Slicing-DataSlicing") & " (" & m_oDataSlicing.Count & IIf(m_oDataSlicing.Count = 1, " " & DISPLAYTEXT("Slicing-Question") & ")", " " & DISPLAYTEXT("Slicing-Questions") & ")"))
            End With
            ' The image index doubles as the node kind (0 root, 1 question, 2 answer), and
            ' AfterSelect depends on this mapping, so icons and kinds must change together.
            nodRoot.Tag = "-1"
            nodRoot.ImageIndex = 0
            nodRoot.SelectedImageIndex = 0
            For i = 0 To m_oDataSlicing.Count - 1
                ' Line breaks and tabs become spaces so each entry shows on one line. The Tag
                ' holds the question's index as a string.
                nodQ = nodRoot.Nodes.Add(m_oDataSlicing.Questions(i).Question.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbVerticalTab, " ").Replace(vbTab, " "))
                nodQ.Tag = i.ToString
                nodQ.ImageIndex = 1
                nodQ.SelectedImageIndex = 1
                ' Loops through UBound inclusive, so an empty answers array adds no answer nodes.
                For j = 0 To UBound(m_oDataSlicing.Questions(i).Answers)
                    nodA = nodQ.Nodes.Add(m_oDataSlicing.Questions(i).Answers(j).Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbVerticalTab, " ").Replace(vbTab, " "))
                    ' An answer's Tag is its index within its own question, and AfterSelect takes
                    ' the question index from the parent node.
                    nodA.Tag = j.ToString
                    nodA.ImageIndex = 2
                    nodA.SelectedImageIndex = 2
                Next j
            Next i
            nodRoot.Expand()
            nodRoot = Nothing
            nodQ = Nothing
            nodA = Nothing
            QuesView.EndUpdate()
        End If

        If m_oData.m_oGroupInfo.HasGroups Then
            For i = 0 To UBound(m_oData.m_oGroupInfo.GroupIndex)
                lstGroups.Items.Add(m_oData.m_oGroupInfo.GroupIndex(i))
            Next
        End If

        ' Only the root is counted. With no questions the root is never added, so the question option
        ' is disabled, and the group option too unless groups are loaded.
        If QuesView.GetNodeCount(False) = 0 Then
            lblNo.Visible = True
            lblNo.BringToFront()
            optQuestion.Enabled = False
            If Not m_oData.m_oGroupInfo.HasGroups Then optGroups.Enabled = False
        End If
    End Sub


    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        ' Cancel clears every selection so the caller sees that nothing was chosen.
        m_oDataSlicing.SelectedQuestion = -1
        m_oDataSlicing.SelectedAnswer = -1
        m_oDataSlicing.SelectedGroup = ""
        Me.Close()
    End Sub

    Private Sub QuesView_AfterSelect(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles QuesView.AfterSelect
        ' Picking a question selects it with answer 0, and picking the root clears the choice and
        ' disables Select.
        Select Case eventArgs.Node.ImageIndex
            Case 1
                m_oDataSlicing.SelectedQuestion = Val(eventArgs.Node.Tag)
                m_oDataSlicing.SelectedAnswer = 0
                btnSelect.Enabled = True
            Case 2
                m_oDataSlicing.SelectedQuestion = Val(eventArgs.Node.Parent.Tag)
                m_oDataSlicing.SelectedAnswer = Val(eventArgs.Node.Tag)
                btnSelect.Enabled = True
            Case 0
                m_oDataSlicing.SelectedQuestion = -1
                m_oDataSlicing.SelectedAnswer = -1
                btnSelect.Enabled = False
        End Select
        ' Clearing the group here keeps a question choice and a group choice from both being set.
        m_oDataSlicing.SelectedGroup = ""
    End Sub

    ''' <summary>
    ''' Entering any listed control stops a pending dim, so moving between controls only fades the
    ''' form if no enter arrives before the timer ticks.
    ''' </summary>
    Private Sub frmSlicing_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.MouseEnter, btnCancel.MouseEnter, btnSelect.MouseEnter, lblNo.MouseEnter, optQuestion.MouseEnter, optGroups.MouseEnter, Panel1.MouseEnter, QuesView.MouseEnter, lstGroups.MouseEnter
        tmrDim.Stop()
        If Me.Opacity <> 1.0# Then
            Me.Opacity = 1.0#
        End If
    End Sub

    Private Sub frmSlicing_MouseLeave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.MouseLeave, btnCancel.MouseLeave, btnSelect.MouseLeave, lblNo.MouseLeave, optQuestion.MouseLeave, optGroups.MouseLeave, Panel1.MouseLeave, QuesView.MouseLeave, lstGroups.MouseLeave
        tmrDim.Start()
    End Sub

    Private Sub tmrDim_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrDim.Tick
        ' The timer stops itself, so each mouse leave causes at most one fade to 25%.
        tmrDim.Stop()
        If Me.Opacity <> 0.25 Then
            Me.Opacity = 0.25
        End If
    End Sub

    ''' <summary>
    ''' Handles both options, so exactly one of the tree or the group list is shown.
    ''' </summary>
    Private Sub optQuestion_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optQuestion.CheckedChanged, optGroups.CheckedChanged
        QuesView.Visible = optQuestion.Checked
        lstGroups.Visible = optGroups.Checked
    End Sub

    Private Sub lstGroups_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstGroups.SelectedIndexChanged
        btnSelect.Enabled = True
        ' A group choice clears the question and answer, which mirrors AfterSelect.
        m_oDataSlicing.SelectedGroup = lstGroups.SelectedItem
        m_oDataSlicing.SelectedQuestion = -1
        m_oDataSlicing.SelectedAnswer = -1

    End Sub

    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' The selection is already stored by the selection handlers, so closing is all that
        ' remains.
        Me.Close()
    End Sub
End Class
End Namespace
