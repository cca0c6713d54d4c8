' Shows the latest poll response (device ID, channel, response) in a single-row grid on a strip
' across the top of the primary screen, drawn over an orange gradient. AddNewItem queues items,
' and a 100 ms timer drains the queue on the UI thread. Each item overwrites row 0, so only the
' last item of a tick stays visible. ChangeDevice writes that row at once. Each item drained by
' the timer raises the form to TopMost, and a mouse enter drops it.
Option Strict On
Namespace TurningPoint
Public Class frmMagnify

    Private WithEvents m_tmrAddItem As Windows.Forms.Timer
    Private m_aItems As New List(Of ResponseDevices.NewPollItem)

    Public Sub AddNewItem(ByVal Item As Object)
        ' CType throws if Item is not a NewPollItem.
        m_aItems.Add(CType(Item, ResponseDevices.NewPollItem))
    End Sub

    Private Sub frmMagnify_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form spans the full width of the primary screen at its origin and keeps its designer
        ' height.
        Me.SetBounds(0, 0, Screen.PrimaryScreen.Bounds.Width, Me.Height)
        m_tmrAddItem = New Timer
        m_tmrAddItem.Interval = 100
        m_tmrAddItem.Start()

        Me.lstView.RowCount = 1
        Me.lstView.Columns(0).HeaderCell.Value = DISPLAYTEXT.Item("FieldDevID")
        Me.lstView.Columns(1).HeaderCell.Value = DISPLAYTEXT.Item("Settings-Channel")
        Me.lstView.Columns(2).HeaderCell.Value = DISPLAYTEXT.Item("Setup-Response")
        Me.lstView.Refresh()
    End Sub

    Private Sub lstView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Dropping TopMost lets other windows cover the strip until the next drained item raises it
    ''' again.
    ''' </summary>
    Private Sub frmMagnify_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.TopMost = False
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub

    Private Sub m_tmrAddItem_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_tmrAddItem.Tick
        ' Items are drained oldest first. A failure while writing cells is swallowed, so the rest
        ' of the queue is still processed.
        While (m_aItems.Count > 0)
            Dim item As ResponseDevices.NewPollItem = m_aItems.Item(0)
            m_aItems.RemoveAt(0)
            Try
                If Not Me.lstView Is Nothing AndAlso Me.lstView.RowCount > 0 AndAlso Me.lstView.ColumnCount > 0 Then
                    Me.lstView.Rows(0).Cells(0).Value = item.DeviceID
                    Me.lstView.Rows(0).Cells(1).Value = item.Channel
                    Me.lstView.Rows(0).Cells(2).Value = item.Response
                    Me.lstView.Refresh()
                End If
            Catch ex As Exception

            End Try
            Me.TopMost = True
        End While
    End Sub

    Private Sub frmMagnify_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim Colours(0) As System.Drawing.Color
        Try
            Dim oPath As New System.Drawing.Drawing2D.GraphicsPath
            ' The ellipse starts 20 px left of the form and halfway down, and is twice the form's
            ' width. The gradient runs from dark orange at its centre to a lighter surround.
            oPath.AddEllipse(-20, Me.Height \ 2, Me.Width * 2, Me.Height)
            Dim oBrush As New System.Drawing.Drawing2D.PathGradientBrush(oPath)
            Colours(0) = Color.FromArgb(246, 172, 103)
            oBrush.SurroundColors = Colours
            oBrush.CenterColor = Color.FromArgb(240, 118, 0)
            e.Graphics.FillPath(oBrush, oPath)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the same three cells as the timer, immediately and from strings, only when the grid
    ''' has a row and columns.
    ''' </summary>
    Public Sub ChangeDevice(ByVal sDevID As String, ByVal sChannel As String, _
    ByVal sResponse As String)
        Try
            If Not Me.lstView Is Nothing AndAlso Me.lstView.RowCount > 0 AndAlso Me.lstView.ColumnCount > 0 Then
                Me.lstView.Rows(0).Cells(0).Value = sDevID
                Me.lstView.Rows(0).Cells(1).Value = sChannel
                Me.lstView.Rows(0).Cells(2).Value = sResponse
                Me.lstView.Refresh()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)


    End Sub
End Class
End Namespace
