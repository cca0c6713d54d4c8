' Supplies toolbar button faces from the form's image lists. setIcon takes the image at index from
' the list named by ListName, copies it into a 16 by 16 bitmap and puts it on an Office
' CommandBarButton. For host versions above 9 it assigns the bitmap and a transparency mask it
' builds directly. Otherwise the face goes through the clipboard and PasteFace. The constructor
' applies right-to-left alignment to the form.
Option Explicit On 
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Graph = Microsoft.Office.Interop.Graph

Namespace TurningPoint
Public Class frmIcons

    Public Sub New()
        InitializeComponent()
        Call Language.RTLAlignForm(Me)
    End Sub

    Private Sub frmIcons_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Sub setIcon(ByVal index As Integer, ByRef button As Microsoft.Office.Core.CommandBarButton, Optional ByVal ListName As String = "MainImages")
        Dim IconBitmap As Bitmap
        Dim MaskBitmap As Bitmap
        Dim iSize As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer

        ' PPT 2007 Toolbar Button Support 
        ' This code converts the image into a format compatible with the Button
        ' object from PPT 2003.  This code will need to be tweaked if any changes
        ' are made to setIcon() in the button class.
        With Me
            ' ListName is compared in upper case, so "tools" and "Tools" both select the Tools
            ' list; a name matching no case leaves IconBitmap as Nothing, and the method returns
            ' without touching the button.
            Select Case ListName.ToUpper
                Case "MAINIMAGES"
                    IconBitmap = New System.Drawing.Bitmap(.MainImages.Images(index), 16, 16)
                Case "COUNTDOWNIMAGES"
                    IconBitmap = New System.Drawing.Bitmap(.CountdownImages.Images(index), 16, 16)
                Case "ANSWERNOWIMAGES"
                    IconBitmap = New System.Drawing.Bitmap(.AnswerNowImages.Images(index), 16, 16)
                Case "RESPONSECOUNTERIMAGES"
                    IconBitmap = New System.Drawing.Bitmap(.ResponseCounterImages.Images(index), 16, 16)
                Case "INSERTSLIDE"
                    IconBitmap = New System.Drawing.Bitmap(.InsertSlide.Images(index), 16, 16)
                Case "INSERTOBJECT"
                    IconBitmap = New System.Drawing.Bitmap(.InsertObject.Images(index), 16, 16)
                Case "TOOLS"
                    IconBitmap = New System.Drawing.Bitmap(.Tools.Images(index), 16, 16)
                Case "RESET"
                    IconBitmap = New System.Drawing.Bitmap(.Reset.Images(index), 16, 16)
                Case "PARTICIPANTS"
                    IconBitmap = New System.Drawing.Bitmap(.Participants.Images(index), 16, 16)
            End Select
        End With

        If IconBitmap Is Nothing Then
            Exit Sub
        End If

        ' Val reads the leading number of the version string, so "11.0" gives 11 and takes the
        ' Picture and Mask path.
        If Val(PPApp.Version) > 9 Then
            iSize = 16
            MaskBitmap = New Bitmap(iSize, iSize)
            For k = 0 To iSize - 1
                For l = 0 To iSize - 1
                    ' Pixels with alpha 0 become white in the mask and all others black, so only
                    ' fully transparent pixels are hidden; a half-transparent pixel still counts
                    ' as drawn.
                    If IconBitmap.GetPixel(k, l).A = 0 Then
                        MaskBitmap.SetPixel(k, l, System.Drawing.Color.White)
                    Else
                        MaskBitmap.SetPixel(k, l, System.Drawing.Color.Black)
                    End If
                Next
            Next
            button.Picture = ConvertImage.ImageToIPicture(IconBitmap)
            button.Mask = ConvertImage.ImageToIPicture(MaskBitmap)
            MaskBitmap.Dispose()
            IconBitmap.Dispose()
        Else
            m = 16
            For n = 0 To m - 1
                For o = 0 To m - 1
                    If IconBitmap.GetPixel(n, o).A = 0 Then
                        ' This path has no mask, so transparent pixels are painted in the system
                        ' Control colour to blend with the toolbar background.
                        IconBitmap.SetPixel(n, o, System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control))
                    End If
                Next
            Next
            ' PasteFace reads the face from the clipboard, so the bitmap must be placed there
            ' first; whatever the user had on the clipboard is replaced.
            System.Windows.Forms.Clipboard.SetDataObject(IconBitmap)
            button.PasteFace()
        End If

    End Sub

End Class
End Namespace
