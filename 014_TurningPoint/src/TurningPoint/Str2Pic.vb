' Renders text, or text mixed with an image, into a bitmap in a fixed font and colours. Each
' method measures the string on a throwaway 200×22 bitmap and then creates a bitmap of the
' measured size. Next it paints the background and draws the content from the top-left corner. The
' caller receives the new bitmap, and the method disposes of the fonts, brushes and graphics it
' created.
Imports System.Drawing
Imports System

Namespace TurningPoint
Public Class Str2Pic

  ''' <summary>
  ''' Height and Width only size the throwaway bitmap used for measuring. The returned bitmaps are
  ''' sized from the measured text.
  ''' </summary>
  Private Height As Integer = 22
  Private Width As Integer = 200
  Private FontColor As Color = Color.Black
  Private BackColor As Color = Color.White
  Private FontName As String = "Times New Roman"
  Private FontSize As Integer = 14

  Public Sub New()

  End Sub


  ''' <summary>
  ''' Returns a bitmap just large enough for Str, drawn in black on white.
  ''' </summary>
  Public Function convertStr(ByVal Str As String) As Bitmap

    convertStr = Nothing
    Dim objFont As New Font(FontName, FontSize)
    Dim objPoint As New PointF(0, 0)
    Dim objBrushFont As New SolidBrush(FontColor)
    Dim objBrushBack As New SolidBrush(BackColor)
    Dim objBitmap As New Bitmap(Width, Height)
    Dim objGraphic As Graphics = Graphics.FromImage(objBitmap)

    Dim objSize As SizeF = objGraphic.MeasureString(Str, objFont)


    ' The width is the measured width rounded, minus one pixel, and at least one pixel. For
    ' example, 87.6 becomes 88, then 87.
    objGraphic.Dispose()
    objBitmap.Dispose()
    objBitmap = New Bitmap(Math.Max(1, Convert.ToInt32(objSize.Width) - 1), _
        Math.Max(1, Convert.ToInt32(objSize.Height)))

    objGraphic = Graphics.FromImage(objBitmap)
    objGraphic.FillRectangle(objBrushBack, 0, 0, _
      Convert.ToInt32(objSize.Width) - 1, Convert.ToInt32(objSize.Height))
    objGraphic.DrawString(Str, objFont, objBrushFont, objPoint)
    objGraphic.Dispose()
    objFont.Dispose()
    objBrushFont.Dispose()
    objBrushBack.Dispose()
    convertStr = objBitmap

  End Function

  ''' <summary>
  ''' Draws text and an image on one line. When str contains the DEL1 delimiter, the image goes
  ''' between the first two parts. Otherwise the image comes first and the text follows it.
  ''' </summary>
  Public Function createMixedPic(ByVal str As String, ByVal im As Image) As Bitmap

    createMixedPic = Nothing
    Dim objFont As New Font(FontName, FontSize)
    Dim objPoint As New PointF(0, 0)
    Dim objBrushFont As New SolidBrush(FontColor)
    Dim objBrushBack As New SolidBrush(BackColor)
    Dim objBitmap As New Bitmap(Width, Height)
    Dim objGraphic As Graphics = Graphics.FromImage(objBitmap)

    Dim objSize As SizeF = objGraphic.MeasureString(str, objFont)

    'asuming that the output picture is one line
    Dim ImHei As Integer = CInt(objSize.Height - 1)

    If ImHei < im.Height Then
      ImHei = im.Height
    End If

    Dim sa() As String
    ' Only the first two parts are drawn. Any text after a second delimiter is left out.
    sa = str.Split(CChar(m_oSettings.DEL1))

    objGraphic.Dispose()
    objBitmap.Dispose()
    ' Width comes from measuring the whole string, delimiter included, plus the image width minus
    ' one.
    objBitmap = New Bitmap(Convert.ToInt32(objSize.Width) + im.Width - 1, _
        ImHei)
    objGraphic = Graphics.FromImage(objBitmap)

    objGraphic.FillRectangle(objBrushBack, 0, 0, _
      Convert.ToInt32(objSize.Width) + im.Width - 1, ImHei)

    If sa.Length < 2 Then

      objGraphic.DrawImage(im, objPoint)
      objPoint.X = objPoint.X + im.Width
      objGraphic.DrawString(sa(0), objFont, objBrushFont, objPoint)

    Else

      objGraphic.DrawString(sa(0), objFont, objBrushFont, objPoint)

      objSize = objGraphic.MeasureString(sa(0), objFont)

      ' Moves past the first part's measured width, minus one pixel, before the image is drawn.
      objPoint.X = objPoint.X + (objSize.Width - 1)
      objGraphic.DrawImage(im, objPoint)

      objPoint.X = objPoint.X + im.Width
      objGraphic.DrawString(sa(1), objFont, objBrushFont, objPoint)

    End If

    objGraphic.Dispose()
    objFont.Dispose()
    objBrushFont.Dispose()
    objBrushBack.Dispose()
    createMixedPic = objBitmap

  End Function

End Class
End Namespace
