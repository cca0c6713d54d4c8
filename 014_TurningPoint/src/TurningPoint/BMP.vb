' Assembles an uncompressed Windows BMP file in memory. Callers set width, height and bit depth,
' optionally add up to 256 "#RRGGBB" palette entries, and append Base64 pixel text in pieces. They
' then call ToBytes, which writes the 14-byte file header, the 40-byte info header, the palette
' and the decoded pixels in that order. The pixel pieces are only concatenated until ToBytes, so
' they need to form valid Base64 only as a whole.
Imports System.Text
Imports System.Text.Encoding
Imports System.IO
Imports System.Drawing.Imaging

Namespace TurningPoint

Public Class BMP
    Private Const BITMAPFILEHEADER_SIZE As Integer = 14
    Private Const BITMAPINFOHEADER_SIZE As Integer = 40
    Private Const RGBQUAD_SIZE As Integer = 4
    Private Const MAX_PALETTE_ENTRIES As Integer = 256
    Private sbfType As String = "BM"
    Private bfTemp As Byte() = System.Text.Encoding.Unicode.GetBytes(sbfType)
    ''' <summary>
    ''' Unicode here is UTF-16LE, so "BM" encodes as B,0,M,0, and indices 0 and 2 give the two ASCII
    ''' signature bytes.
    ''' </summary>
    Private bfType As Byte() = {bfTemp(0), bfTemp(2)}
    Private bfSize As UInt32 = System.Convert.ToUInt32(0)
    Private bfReserved1 As UInt16 = System.Convert.ToUInt16(0)
    Private bfReserved2 As UInt16 = System.Convert.ToUInt16(0)
    Private bfOffBits As UInt32 = System.Convert.ToUInt32(0)
    Private biSize As UInt32 = System.Convert.ToUInt32(BITMAPINFOHEADER_SIZE)
    Private biWidth As Int32 = 0
    Private biHeight As Int32 = 0
    Private biPlanes As Int16 = 1
    Private biBitCount As UInt16 = System.Convert.ToUInt16(0)
    Private biCompression As UInt32 = System.Convert.ToUInt32(0)
    Private biSizeImage As UInt32 = System.Convert.ToUInt32(0)
    Private biXPelsPerMeter As Int32 = 0
    Private biYPelsPerMeter As Int32 = 0
    Private biClrUsed As UInt32 = System.Convert.ToUInt32(0)
    Private biClrImportant As UInt32 = System.Convert.ToUInt32(0)
    Private paletteCount As Integer = 0
    Private pixelData As String = ""
    Private paletteEntry As Byte()() = New Byte(MAX_PALETTE_ENTRIES)() {}

    ''' <summary>
    ''' VB upper bounds are inclusive, so this fills 257 rows of 5 bytes each; ToBytes reads only
    ''' the first four bytes of rows below paletteCount.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        For i As Integer = 0 To MAX_PALETTE_ENTRIES
            ReDim Preserve paletteEntry(i)(RGBQUAD_SIZE)
        Next
    End Sub

    Public Sub setWidth(ByVal width As Int32)
        Me.biWidth = width
    End Sub

    Public Sub setHeight(ByVal height As Int32)
        Me.biHeight = height
    End Sub

    Public Sub setBitDepth(ByVal bitDepth As Int32)
        Me.biBitCount = System.Convert.ToUInt16(bitDepth)
    End Sub

    ''' <summary>
    ''' "#FF8000" puts red FF at index 0, green 80 at 1 and blue 00 at 2, leaving byte 3 zero. Any
    ''' string not exactly 7 characters becomes a black entry but still uses a slot, and non-hex
    ''' digits make Convert.ToInt32 throw.
    ''' </summary>
    Public Sub addPaletteEntry(ByVal data As String)
        If paletteCount < MAX_PALETTE_ENTRIES Then
            If data.Length <> 7 Then
                Me.paletteEntry(paletteCount)(0) = &H0
                Me.paletteEntry(paletteCount)(1) = &H0
                Me.paletteEntry(paletteCount)(2) = &H0
                Me.paletteEntry(paletteCount)(3) = &H0
            Else

                For i As Integer = 0 To 3 - 1
                    Dim start As Integer = i * 2 + 1
                    Dim param As Integer = System.Convert.ToInt32(data.Substring(start, 2), 16)
                    Me.paletteEntry(paletteCount)(i) = CByte(param)
                Next
            End If

            Me.paletteCount += 1
        End If

    End Sub

    Public Sub appendPixelData(ByVal data As String)
        Me.pixelData += data
    End Sub

    Public Function ToBytes() As Byte()
        Dim bgrqData As Integer = 0

        ' A palette is emitted only for 1 to 8 bits per pixel; other depths write none and set
        ' biClrUsed to 0.
        If System.Convert.ToInt16(Me.biBitCount) > 0 And System.Convert.ToInt16(Me.biBitCount) <= 8 Then
            bgrqData = Me.paletteCount * RGBQUAD_SIZE
        End If

        Dim bfSizeOff As Integer = 54 + bgrqData
        ' Rows are padded to a multiple of 4 bytes: width 10 at 24 bits gives (240+7)\8 = 30
        ' bytes, which (30+3) And Not 3 rounds to 32. Height uses its absolute value because a
        ' negative height marks a top-down image.
        Dim pixelByteValue As Integer = ((Me.biWidth * System.Convert.ToInt16(Me.biBitCount)) + 7) \ 8
        pixelByteValue = (pixelByteValue + 3) And Not 3
        Dim bfSizePix As Integer = pixelByteValue * Math.Abs(Me.biHeight)
        Dim totalByteSize As Integer = bfSizeOff + bfSizePix
        Dim objMs As MemoryStream = New MemoryStream()
        Dim bw As BinaryWriter = New BinaryWriter(objMs)
        ' Sizes come from the dimensions, not the pixel string, so that string should decode to
        ' exactly stride times height bytes for the header to agree with the data.
        Me.bfSize = System.Convert.ToUInt32(totalByteSize)
        Me.bfOffBits = System.Convert.ToUInt32(bfSizeOff)
        Me.biClrUsed = System.Convert.ToUInt32(bgrqData \ RGBQUAD_SIZE)
        bw.Write(Me.bfType)
        bw.Write(Me.bfSize)
        bw.Write(Me.bfReserved1)
        bw.Write(Me.bfReserved2)
        bw.Write(Me.bfOffBits)
        bw.Write(Me.biSize)
        bw.Write(Me.biWidth)
        bw.Write(Me.biHeight)
        bw.Write(Me.biPlanes)
        bw.Write(Me.biBitCount)
        bw.Write(Me.biCompression)
        bw.Write(Me.biSizeImage)
        bw.Write(Me.biXPelsPerMeter)
        bw.Write(Me.biYPelsPerMeter)
        bw.Write(Me.biClrUsed)
        bw.Write(Me.biClrImportant)

        If bgrqData > 0 Then

            ' RGBQUAD order is blue, green, red, reserved, hence the reversed indices.
            For i As Integer = 0 To Me.paletteCount - 1
                bw.Write(Me.paletteEntry(i)(2))
                bw.Write(Me.paletteEntry(i)(1))
                bw.Write(Me.paletteEntry(i)(0))
                bw.Write(Me.paletteEntry(i)(3))
            Next
        End If

        Dim pixData As Byte() = System.Convert.FromBase64String(Me.pixelData)
        bw.Write(pixData)
        Return objMs.ToArray()
    End Function
End Class
End Namespace
