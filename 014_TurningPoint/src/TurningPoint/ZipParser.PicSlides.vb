Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Xml
Imports System.Drawing
Imports System.Runtime.InteropServices

Namespace TurningPoint
Partial Public Class ZipParser

    'Shape attributes

    'Returns the location of each answer's shape given the number of shapes (also sets the maximum height and width)
    Private Function GetShapeSize(ByRef CurHeight As Single, ByRef CurWidth As Single, ByVal ansCount As Integer) As Single(,)
        ' Returns one row per answer: column 0 is the slot's Top and column 1 its Left, in points.
        ' CurHeight and CurWidth receive the size cap shared by every slot. Counts outside 2 to 10
        ' return Nothing with a 50 by 50 cap.
        Dim retArray(,) As Single

        ' Slots in a row share a Top and slots in a column share a Left. For 4 answers that is a 2
        ' by 2 grid with Tops 162 and 324 and Lefts 30 and 234.
        Select Case ansCount
            Case 2 'Picture (points) - Wide
                CurHeight = 120
                CurWidth = 324
                ReDim retArray(1, 1)
                ' Both slots share Left 36 and are stacked 154 points apart.
                retArray(0, 0) = 168
                retArray(0, 1) = 36
                retArray(1, 0) = 322
                retArray(1, 1) = 36
            Case 3 '150 width by 90 height
                CurHeight = 90
                CurWidth = 150
                ReDim retArray(2, 1)
                ' Each slot has its own row, and the middle one is shifted right to 246, forming a
                ' zig-zag.
                retArray(0, 0) = 162
                retArray(0, 1) = 42
                retArray(1, 0) = 258
                retArray(1, 1) = 246
                retArray(2, 0) = 354
                retArray(2, 1) = 42
            Case 4 '155 width by 120 height
                CurHeight = 120
                CurWidth = 155
                ReDim retArray(3, 1)
                retArray(0, 0) = 162
                retArray(0, 1) = 30
                retArray(1, 0) = 162
                retArray(1, 1) = 234
                retArray(2, 0) = 324
                retArray(2, 1) = 30
                retArray(3, 0) = 324
                retArray(3, 1) = 234
            Case 5 '119 width by 72 height
                CurHeight = 72
                CurWidth = 119
                ReDim retArray(4, 1)
                retArray(0, 0) = 168
                retArray(0, 1) = 30
                retArray(1, 0) = 168
                retArray(1, 1) = 270
                retArray(2, 0) = 270
                retArray(2, 1) = 150
                retArray(3, 0) = 366
                retArray(3, 1) = 30
                retArray(4, 0) = 366
                retArray(4, 1) = 270
            Case 6 '119 width by 72 height
                CurHeight = 72
                CurWidth = 119
                ReDim retArray(5, 1)
                retArray(0, 0) = 168
                retArray(0, 1) = 54
                retArray(1, 0) = 168
                retArray(1, 1) = 258
                retArray(2, 0) = 270
                retArray(2, 1) = 54
                retArray(3, 0) = 270
                retArray(3, 1) = 258
                retArray(4, 0) = 372
                retArray(4, 1) = 54
                retArray(5, 0) = 372
                retArray(5, 1) = 258
            Case 7 ' 84 width by 60 height
                CurHeight = 60
                CurWidth = 84
                ReDim retArray(6, 1)
                ' Cases 7 and 8 use the 9-slot grid with the trailing slots left out.
                retArray(0, 0) = 168
                retArray(0, 1) = 42
                retArray(1, 0) = 168
                retArray(1, 1) = 162
                retArray(2, 0) = 168
                retArray(2, 1) = 282
                retArray(3, 0) = 264
                retArray(3, 1) = 42
                retArray(4, 0) = 264
                retArray(4, 1) = 162
                retArray(5, 0) = 264
                retArray(5, 1) = 282
                retArray(6, 0) = 360
                retArray(6, 1) = 42
            Case 8 ' 84 width by 60 height
                CurHeight = 60
                CurWidth = 84
                ReDim retArray(7, 1)
                retArray(0, 0) = 168
                retArray(0, 1) = 42
                retArray(1, 0) = 168
                retArray(1, 1) = 162
                retArray(2, 0) = 168
                retArray(2, 1) = 282
                retArray(3, 0) = 264
                retArray(3, 1) = 42
                retArray(4, 0) = 264
                retArray(4, 1) = 162
                retArray(5, 0) = 264
                retArray(5, 1) = 282
                retArray(6, 0) = 360
                retArray(6, 1) = 42
                retArray(7, 0) = 360
                retArray(7, 1) = 162
            Case 9 ' 84 width by 60 height
                CurHeight = 60
                CurWidth = 84
                ReDim retArray(8, 1)
                retArray(0, 0) = 168
                retArray(0, 1) = 42
                retArray(1, 0) = 168
                retArray(1, 1) = 162
                retArray(2, 0) = 168
                retArray(2, 1) = 282
                retArray(3, 0) = 264
                retArray(3, 1) = 42
                retArray(4, 0) = 264
                retArray(4, 1) = 162
                retArray(5, 0) = 264
                retArray(5, 1) = 282
                retArray(6, 0) = 360
                retArray(6, 1) = 42
                retArray(7, 0) = 360
                retArray(7, 1) = 162
                retArray(8, 0) = 360
                retArray(8, 1) = 282
            Case 10 ' 84 width by 60 height
                CurHeight = 60
                CurWidth = 84
                ReDim retArray(9, 1)
                ' Ten slots need a fourth row, so rows start at 150 and step 84 instead of
                ' starting at 168 and stepping 96.
                retArray(0, 0) = 150
                retArray(0, 1) = 42
                retArray(1, 0) = 150
                retArray(1, 1) = 162
                retArray(2, 0) = 150
                retArray(2, 1) = 282
                retArray(3, 0) = 234
                retArray(3, 1) = 42
                retArray(4, 0) = 234
                retArray(4, 1) = 162
                retArray(5, 0) = 234
                retArray(5, 1) = 282
                retArray(6, 0) = 318
                retArray(6, 1) = 42
                retArray(7, 0) = 318
                retArray(7, 1) = 162
                retArray(8, 0) = 318
                retArray(8, 1) = 282
                retArray(9, 0) = 402
                retArray(9, 1) = 42
            Case Else
                CurHeight = 50
                CurWidth = 50

                ' Callers treat Nothing as no layout and fall back to offsets of AnsCnt * 10.
                Return Nothing
        End Select

        Return retArray
    End Function
    ''' <summary>
    ''' Places one grouped picture, label and arrow for each entry in CurSlideInfo.AnsText.
    ''' BulletList supplies each label by answer index and must hold at least as many entries as
    ''' there are answers.
    ''' </summary>
    Private Sub MakePicSlide(ByRef CurSlide As PowerPoint.Slide, ByRef BulletList() As String)
        Dim strImagePath As String
        Dim CurShapeSizes(,) As Single
        Dim ArrowGroup() As String, ArrowElems() As Object
        Dim AnsPicture, PicChoiceGroup As PowerPoint.Shape
        Dim LetterText As PowerPoint.Shape
        Dim CurArrow As PowerPoint.Shape
        Dim bUseImageString As Boolean
        Dim ImgString As String
        Dim bCreatedPicPath As Boolean
        Dim imagedoc As XmlDocument
        Dim exc As Exception
        Dim strConvert As Str2Pic
        Dim bmpConvert As Bitmap
        Dim intSearch, intEnd As Integer
        Dim sTopMargin, sLeftMargin As Single
        Dim exc2 As Exception
        Dim ImageRatio As Double


        ' On zero-based slides the caller's list is replaced, and the change is seen by the caller
        ' because it is ByRef. Only ten labels exist, so BulletList(AnsCnt) needs AnsCnt below 10.
        If CurSlide.Tags.Item("ZeroBased") = "True" Then
            BulletList = {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        End If

        Dim strCorrectAns As String = ""

        'Set the picture path
        strImagePath = ExtractPath + "\QIZ_0_M\data\images\"

        'Initialize
        AnsPicture = Nothing
        ArrowElems = Nothing
        CurShapeSizes = Nothing
        sTopMargin = 0
        sLeftMargin = 0
        bCreatedPicPath = False

        Dim NumSupImages As Integer = 0
        'Cycle through each answer
        For AnsCnt As Integer = 0 To CurSlideInfo.AnsText.Count - 1

            ' GetShapeSize writes the height cap into sTopMargin and the width cap into
            ' sLeftMargin, so despite their names both hold size caps, not margins. It runs before
            ' any placeholder is drawn, so placeholders use this answer count's caps.
            CurShapeSizes = GetShapeSize(sTopMargin, sLeftMargin, CurSlideInfo.AnsText.Count)


            bUseImageString = False
            Try
                imagedoc = New XmlDocument
                imagedoc.LoadXml(CurSlideInfo.AnsText(AnsCnt).ToString)
                ' Markup that parses but holds no text apart from spaces is treated as an
                ' image-only answer. Only spaces are removed, so tabs or line breaks still count
                ' as text. Markup that fails to parse leaves the flag False.
                If imagedoc.DocumentElement.InnerText.Replace(" ", "") = "" Then
                    bUseImageString = True
                End If
            Catch exc
                bUseImageString = False
            End Try


            ' Or evaluates every operand, so AnsAlias needs an entry for every AnsText entry even
            ' when the first test matches. IndexOf("<img") > 0 does not match a tag at position 0.
            If CurSlideInfo.AnsText(AnsCnt).ToString.IndexOf("Picture Choice") = 0 Or _
                CurSlideInfo.AnsAlias(AnsCnt).ToString.IndexOf("<img") > 0 Or bUseImageString = True Then

                'Picture Choice or old images have been named according to their position (can use original formatting on these). Also new style images that have no string have been named the same way as list of images would be in correct order

                'If this was an answer with a picture - then add the picture
                If AnsCnt < CurSlideInfo.AnsImages.Count Then 'Get rid of unsupported image error
                    ' Reached only when AnsCnt is below AnsImages.Count; otherwise AnsPicture
                    ' stays Nothing and the layout step below skips this answer.
                    If System.IO.File.Exists(CurSlideInfo.AnsImages.Item(AnsCnt)) Then
                        If System.IO.File.Exists(CurSlideInfo.AnsImages.Item(AnsCnt)) Then
                            ' The picture is not linked, is saved with the document and keeps its
                            ' native size (-1, -1). It starts at Left -1000, off the slide, until
                            ' it is positioned below.
                            AnsPicture = CurSlide.Shapes.AddPicture(CurSlideInfo.AnsImages.Item(AnsCnt), Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, -1000, 100, -1, -1)
                        Else
                            ' The placeholder is a square whose side is the slot width cap.
                            AnsPicture = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, sLeftMargin, sLeftMargin)
                        End If
                    Else
                        ' When the file at this answer's own index is missing, the path at index
                        ' NumSupImages is tried instead. That counter advances only on this path.
                        If System.IO.File.Exists(CurSlideInfo.AnsImages.Item(NumSupImages)) Then 'Need to accommodate for the number of Picture Choice Images
                            AnsPicture = CurSlide.Shapes.AddPicture(CurSlideInfo.AnsImages.Item(NumSupImages), Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, -1000, 100, -1, -1)
                        Else
                            AnsPicture = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, sLeftMargin, sLeftMargin)
                        End If
                        NumSupImages = NumSupImages + 1
                    End If
                End If

            ElseIf CurSlideInfo.AnsAlias(AnsCnt).ToString.IndexOf("[Image Link]") >= 0 Then
                'Images are named according to what XML data it maps to. <img...><ansid>[XX]</ansid></img>

                'Pic choice can also be a respondus image link -------------------------------------------------
                Try

                    'Create string to convert
                    ImgString = CurSlideInfo.AnsAlias(AnsCnt).ToString

                    'Image string check - Try to find an image string (if on the scoring screen, will extract an image string from source)
                    If ImgString <> "" Then
                        'Wrap the string for parsing
                        ImgString = "<temp>" + ImgString + "</temp>"

                        If bRespondus Then
                            ' XML element names are case-sensitive, so SUP is lowercased before
                            ' parsing. Any other occurrence of SUP in the text is lowercased as
                            ' well.
                            ImgString = ImgString.Replace("SUP", "sup")
                        End If

                        imagedoc = New XmlDocument
                        ' The <temp> root lets LoadXml accept plain text or several sibling
                        ' elements. InnerText then keeps only the text and drops every tag.
                        imagedoc.LoadXml(ImgString)
                        ImgString = imagedoc.DocumentElement.InnerText
                    End If

                    'Make temp directory
                    If IO.Directory.Exists(strImagePath) = False Then
                        ' This branch never sets bCreatedPicPath, so a folder created here is not
                        ' removed afterwards.
                        IO.Directory.CreateDirectory(strImagePath)
                    End If

                    'Convert the image string into an image
                    strConvert = New Str2Pic
                    bmpConvert = strConvert.convertStr(ImgString)

                    'Save the image
                    bmpConvert.Save(strImagePath & "pic" & CStr(AnsCnt) & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                    bmpConvert.Dispose()
                    ' Each answer writes its own pic<AnsCnt>.jpg, so files from earlier answers on
                    ' this slide are not overwritten.
                    AnsPicture = CurSlide.Shapes.AddPicture(strImagePath & "pic" & CStr(AnsCnt) & ".jpg", Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, -1000, 100, -1, -1)

                    'Setting hyperlink for the image
                    Dim imageHyperLink As String = ""
                    ' The address is the text between src=" and the next double quote, so the
                    ' attribute must use double quotes. For <img src="a.png">, IndexOf gives 5,
                    ' the name starts at 10 and the closing quote is at 15, giving a.png.
                    intSearch = CurSlideInfo.AnsText(AnsCnt).ToString.IndexOf("src=") 'Locate img tag
                    intEnd = CurSlideInfo.AnsText(AnsCnt).ToString.IndexOf("""", intSearch + 5) 'Locate the end of img tag
                    imageHyperLink = CurSlideInfo.AnsText(AnsCnt).ToString.Substring(intSearch + 5, intEnd - intSearch - 5) 'Substring the file name of image 
                    AnsPicture.ActionSettings(PowerPoint.PpMouseActivation.ppMouseClick).Action = PowerPoint.PpActionType.ppActionHyperlink
                    AnsPicture.ActionSettings(PowerPoint.PpMouseActivation.ppMouseClick).Hyperlink.Address = imageHyperLink
                Catch exc
                    ' On a failure before the picture is added AnsPicture becomes a placeholder, so
                    ' layout still runs for the answer.
                    If AnsPicture Is Nothing Then AnsPicture = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, sLeftMargin, sLeftMargin)
                End Try

            Else
                'This is a new picture choice or image question - use the textbox data to add the image
                'Create a temp path that holds the pic - if the path gets created here, it will get removed here

                Try
                    Dim strAnsPicPath As String

                    'Create string to convert
                    strAnsPicPath = CurSlideInfo.AnsText(AnsCnt).ToString

                    'Image string check - Try to find an image string (if on the scoring screen, will extract an image string from source)
                    If strAnsPicPath <> "" Then
                        'Wrap the string for parsing
                        strAnsPicPath = "<temp>" + strAnsPicPath + "</temp>"

                        If bRespondus Then
                            strAnsPicPath = strAnsPicPath.Replace("SUP", "sup")
                        End If

                        imagedoc = New XmlDocument
                        imagedoc.LoadXml(strAnsPicPath)
                        strAnsPicPath = imagedoc.DocumentElement.InnerText
                    End If

                    'Make temp directory
                    If IO.Directory.Exists(strImagePath) = False Then
                        IO.Directory.CreateDirectory(strImagePath)
                        ' The flag is set only when this branch creates the folder. Once True it
                        ' stays True, so the folder is deleted after this and every later answer,
                        ' and recreated when needed.
                        bCreatedPicPath = True
                    End If

                    'Convert the image string into an image
                    strConvert = New Str2Pic
                    bmpConvert = strConvert.convertStr(strAnsPicPath)

                    'Save the image
                    bmpConvert.Save(strImagePath & "pic" & CStr(AnsCnt) & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                    AnsPicture = CurSlide.Shapes.AddPicture(strImagePath & "pic" & CStr(AnsCnt) & ".jpg", Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, -1000, 100, -1, -1)
                Catch exc
                    AnsPicture = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, sLeftMargin, sLeftMargin)
                End Try

            End If

            'Remove the temp folder
            If bCreatedPicPath Then
                Try
                    ' The JPEG is already in the slide, because AddPicture saves it with the
                    ' document, so the folder is no longer needed. Errors while deleting are
                    ' ignored.
                    IO.Directory.Delete(strImagePath, True)
                Catch exc2
                End Try
            End If

            If AnsPicture IsNot Nothing Then

                AnsPicture.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoTrue

                'Resize as necessary
                ImageRatio = AnsPicture.Height / AnsPicture.Width
                ' Height is capped first, then the width cap is applied to the result.
                ' With 4 answers (caps 120 high, 155 wide), a picture 200 wide by
                ' 300 high (ratio 1.5) becomes 80 by 120. One 600 wide by 100 high (ratio 1/6)
                ' passes the height test and becomes 155 by 25.8.
                If AnsPicture.Height > sTopMargin Then
                    AnsPicture.Height = sTopMargin
                    ' With LockAspectRatio on, setting Height already rescales Width; this line
                    ' sets the same width explicitly.
                    AnsPicture.Width = sTopMargin * (1 / ImageRatio)
                End If
                If AnsPicture.Width > sLeftMargin Then
                    AnsPicture.Width = sLeftMargin
                    AnsPicture.Height = sLeftMargin * ImageRatio
                End If

                If CurShapeSizes IsNot Nothing Then
                    'Move the object
                    AnsPicture.Top = CurShapeSizes(AnsCnt, 0)
                    ' Column 0 of the layout is Top and column 1 is Left.
                    AnsPicture.Left = CurShapeSizes(AnsCnt, 1)
                Else
                    'Move the object
                    AnsPicture.Top = AnsCnt * 10
                    AnsPicture.Left = AnsCnt * 10
                End If

                'Rename the answer shape for the exported image
                AnsPicture.Name = "PSPic" & (AnsCnt + 1).ToString

                'Add the letter label to the group
                LetterText = CurSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, 100, 50, 30)
                ' The PS names let Shapes.Range find these three shapes when grouping.
                LetterText.Name = "PSText" & (AnsCnt + 1).ToString

                LetterText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
                ' AutoSize is turned off before the text is set, so Height stays at 30 and the
                ' label sits exactly above the picture.
                LetterText.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone

                LetterText.TextFrame.TextRange.Text = BulletList(AnsCnt)
                LetterText.TextFrame.TextRange.Font.Size = 24
                LetterText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
                LetterText.Top = AnsPicture.Top - LetterText.Height
                LetterText.Left = AnsPicture.Left

                'Add the arrow to the group
                CurArrow = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCurvedRightArrow, -1000, 100, 15, 40)
                CurArrow.Name = "PSArrow" & (AnsCnt + 1).ToString

                ' The 15 by 40 arrow is placed 20 points below the label's top and 15 points to
                ' its left.
                CurArrow.Top = LetterText.Top + 20
                CurArrow.Left = LetterText.Left - 15


                'Create the group
                ReDim ArrowGroup(2)
                ArrowGroup(0) = "PSPic" & (AnsCnt + 1).ToString
                ArrowGroup(1) = "PSText" & (AnsCnt + 1).ToString
                ArrowGroup(2) = "PSArrow" & (AnsCnt + 1).ToString


                ' Range takes the names as an Object array; assigning the String array works
                ' through array covariance.
                ArrowElems = ArrowGroup

                ' The names must match the three Name assignments above, because Range looks the
                ' shapes up by name.
                PicChoiceGroup = CurSlide.Shapes.Range(ArrowElems).Group

                'Tag the group with a unique id
                PicChoiceGroup.Tags.Add("PCIndex", AnsCnt.ToString)

                ' PCIndex above is always zero-based; only the group name follows ZeroBased.
                ' Answer index 2 is named Picture Choice 2 on zero-based slides and Picture Choice
                ' 3 otherwise.
                If CurSlide.Tags.Item("ZeroBased") = "True" Then
                    PicChoiceGroup.Name = "Picture Choice " & AnsCnt.ToString
                Else
                    PicChoiceGroup.Name = "Picture Choice " & (AnsCnt + 1).ToString
                End If

            End If

            ' This runs even when the answer was skipped, so these variables may be Nothing here.
            ' Resetting them below stops a skipped answer from reusing the previous answer's
            ' shapes.
            ReleaseCOMObjects(AnsPicture)
            ReleaseCOMObjects(CurArrow)
            ReleaseCOMObjects(LetterText)
            ReleaseCOMObjects(PicChoiceGroup)

            AnsPicture = Nothing
            CurArrow = Nothing
            LetterText = Nothing
            PicChoiceGroup = Nothing
        Next

        LetterText = Nothing
        AnsPicture = Nothing
        CurArrow = Nothing
        PicChoiceGroup = Nothing


    End Sub

    ''' <summary>
    ''' Same as MakePicSlide, except that with bComplexAnswers the blank-text test and the rendered
    ''' markup come from AnsAlias instead of AnsText.
    ''' </summary>
    Private Sub MakeQPPicSlide(ByRef CurSlide As PowerPoint.Slide, ByRef BulletList() As String)
        Dim strImagePath As String
        Dim CurShapeSizes(,) As Single
        Dim ArrowGroup() As String, ArrowElems() As Object
        Dim AnsPicture, PicChoiceGroup As PowerPoint.Shape
        Dim LetterText As PowerPoint.Shape
        Dim CurArrow As PowerPoint.Shape
        Dim bUseImageString As Boolean
        Dim ImgString As String
        Dim bCreatedPicPath As Boolean
        Dim imagedoc As XmlDocument
        Dim exc As Exception
        Dim strConvert As Str2Pic
        Dim bmpConvert As Bitmap
        Dim intSearch, intEnd As Integer
        Dim sTopMargin, sLeftMargin As Single
        Dim exc2 As Exception
        Dim ImageRatio As Double


        If CurSlide.Tags.Item("ZeroBased") = "True" Then
            BulletList = {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        End If

        Dim strCorrectAns As String = ""

        'Set the picture path
        strImagePath = ExtractPath + "\QIZ_0_M\data\images\"

        'Initialize
        AnsPicture = Nothing
        ArrowElems = Nothing
        CurShapeSizes = Nothing
        sTopMargin = 0
        sLeftMargin = 0
        bCreatedPicPath = False

        Dim NumSupImages As Integer = 0
        'Cycle through each answer
        For AnsCnt As Integer = 0 To CurSlideInfo.AnsText.Count - 1

            CurShapeSizes = GetShapeSize(sTopMargin, sLeftMargin, CurSlideInfo.AnsText.Count)


            bUseImageString = False
            Try
                imagedoc = New XmlDocument
                ' Complex answers keep their markup in AnsAlias, so the blank-text test reads it
                ' from there.
                If CurSlideInfo.bComplexAnswers Then
                    imagedoc.LoadXml(CurSlideInfo.AnsAlias(AnsCnt).ToString)
                Else
                    imagedoc.LoadXml(CurSlideInfo.AnsText(AnsCnt).ToString)
                End If
                If imagedoc.DocumentElement.InnerText.Replace(" ", "") = "" Then
                    bUseImageString = True
                End If
            Catch exc
                bUseImageString = False
            End Try


            ' As in MakePicSlide, Or evaluates every operand, so AnsAlias needs an entry for each
            ' answer.
            If CurSlideInfo.AnsText(AnsCnt).ToString.IndexOf("Picture Choice") = 0 Or _
                CurSlideInfo.AnsAlias(AnsCnt).ToString.IndexOf("<img") > 0 Or bUseImageString = True Then

                'Picture Choice or old images have been named according to their position (can use original formatting on these). Also new style images that have no string have been named the same way as list of images would be in correct order

                'If this was an answer with a picture - then add the picture
                If AnsCnt < CurSlideInfo.AnsImages.Count Then 'Get rid of unsupported image error
                    If System.IO.File.Exists(CurSlideInfo.AnsImages.Item(AnsCnt)) Then
                        If System.IO.File.Exists(CurSlideInfo.AnsImages.Item(AnsCnt)) Then
                            AnsPicture = CurSlide.Shapes.AddPicture(CurSlideInfo.AnsImages.Item(AnsCnt), Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, -1000, 100, -1, -1)
                        Else
                            AnsPicture = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, sLeftMargin, sLeftMargin)
                        End If
                    Else
                        ' When the file at this answer's own index is missing, the path at index
                        ' NumSupImages is tried instead.
                        If System.IO.File.Exists(CurSlideInfo.AnsImages.Item(NumSupImages)) Then 'Need to accommodate for the number of Picture Choice Images
                            AnsPicture = CurSlide.Shapes.AddPicture(CurSlideInfo.AnsImages.Item(NumSupImages), Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, -1000, 100, -1, -1)
                        Else
                            AnsPicture = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, sLeftMargin, sLeftMargin)
                        End If
                        NumSupImages = NumSupImages + 1
                    End If
                End If

            ElseIf CurSlideInfo.AnsAlias(AnsCnt).ToString.IndexOf("[Image Link]") >= 0 Then
                'Images are named according to what XML data it maps to. <img...><ansid>[XX]</ansid></img>

                'Pic choice can also be a respondus image link -------------------------------------------------
                Try

                    'Create string to convert
                    ImgString = CurSlideInfo.AnsAlias(AnsCnt).ToString

                    'Image string check - Try to find an image string (if on the scoring screen, will extract an image string from source)
                    If ImgString <> "" Then
                        'Wrap the string for parsing
                        ImgString = "<temp>" + ImgString + "</temp>"

                        If bRespondus Then
                            ImgString = ImgString.Replace("SUP", "sup")
                        End If

                        imagedoc = New XmlDocument
                        imagedoc.LoadXml(ImgString)
                        ImgString = imagedoc.DocumentElement.InnerText
                    End If

                    'Make temp directory
                    If IO.Directory.Exists(strImagePath) = False Then
                        IO.Directory.CreateDirectory(strImagePath)
                    End If

                    'Convert the image string into an image
                    strConvert = New Str2Pic
                    bmpConvert = strConvert.convertStr(ImgString)

                    'Save the image
                    bmpConvert.Save(strImagePath & "pic" & CStr(AnsCnt) & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                    AnsPicture = CurSlide.Shapes.AddPicture(strImagePath & "pic" & CStr(AnsCnt) & ".jpg", Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, -1000, 100, -1, -1)

                    'Setting hyperlink for the image
                    Dim imageHyperLink As String = ""
                    ' The hyperlink is read from AnsText even for complex answers, and the src
                    ' attribute must use double quotes.
                    intSearch = CurSlideInfo.AnsText(AnsCnt).ToString.IndexOf("src=") 'Locate img tag
                    intEnd = CurSlideInfo.AnsText(AnsCnt).ToString.IndexOf("""", intSearch + 5) 'Locate the end of img tag
                    imageHyperLink = CurSlideInfo.AnsText(AnsCnt).ToString.Substring(intSearch + 5, intEnd - intSearch - 5) 'Substring the file name of image 
                    AnsPicture.ActionSettings(PowerPoint.PpMouseActivation.ppMouseClick).Action = PowerPoint.PpActionType.ppActionHyperlink
                    AnsPicture.ActionSettings(PowerPoint.PpMouseActivation.ppMouseClick).Hyperlink.Address = imageHyperLink
                Catch exc
                    If AnsPicture Is Nothing Then AnsPicture = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, sLeftMargin, sLeftMargin)
                End Try

            Else
                'This is a new picture choice or image question - use the textbox data to add the image
                'Create a temp path that holds the pic - if the path gets created here, it will get removed here

                Try
                    Dim strAnsPicPath As String

                    'Create string to convert
                    If CurSlideInfo.bComplexAnswers Then
                        ' Must stay in step with the blank-text test above, which reads the same
                        ' field.
                        strAnsPicPath = CurSlideInfo.AnsAlias(AnsCnt).ToString
                    Else
                        strAnsPicPath = CurSlideInfo.AnsText(AnsCnt).ToString
                    End If

                    'Image string check - Try to find an image string (if on the scoring screen, will extract an image string from source)
                    If strAnsPicPath <> "" Then
                        'Wrap the string for parsing
                        strAnsPicPath = "<temp>" + strAnsPicPath + "</temp>"

                        If bRespondus Then
                            strAnsPicPath = strAnsPicPath.Replace("SUP", "sup")
                        End If

                        imagedoc = New XmlDocument
                        imagedoc.LoadXml(strAnsPicPath)
                        strAnsPicPath = imagedoc.DocumentElement.InnerText
                    End If

                    'Make temp directory
                    If IO.Directory.Exists(strImagePath) = False Then
                        IO.Directory.CreateDirectory(strImagePath)
                        ' Once True the flag stays True, so the folder is deleted after this and
                        ' every later answer.
                        bCreatedPicPath = True
                    End If

                    'Convert the image string into an image
                    strConvert = New Str2Pic
                    bmpConvert = strConvert.convertStr(strAnsPicPath)

                    'Save the image
                    bmpConvert.Save(strImagePath & "pic" & CStr(AnsCnt) & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                    bmpConvert.Dispose()
                    AnsPicture = CurSlide.Shapes.AddPicture(strImagePath & "pic" & CStr(AnsCnt) & ".jpg", Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, -1000, 100, -1, -1)
                Catch exc
                    AnsPicture = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeNoSymbol, -1000, 100, sLeftMargin, sLeftMargin)
                End Try

            End If

            'Remove the temp folder
            If bCreatedPicPath Then
                Try
                    IO.Directory.Delete(strImagePath, True)
                Catch exc2
                End Try
            End If

            If AnsPicture IsNot Nothing Then

                AnsPicture.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoTrue

                'Resize as necessary
                ImageRatio = AnsPicture.Height / AnsPicture.Width
                ' Height is capped first, then the width cap is applied to the result,
                ' as in MakePicSlide.
                If AnsPicture.Height > sTopMargin Then
                    AnsPicture.Height = sTopMargin
                    AnsPicture.Width = sTopMargin * (1 / ImageRatio)
                End If
                If AnsPicture.Width > sLeftMargin Then
                    AnsPicture.Width = sLeftMargin
                    AnsPicture.Height = sLeftMargin * ImageRatio
                End If

                If CurShapeSizes IsNot Nothing Then
                    'Move the object
                    AnsPicture.Top = CurShapeSizes(AnsCnt, 0)
                    AnsPicture.Left = CurShapeSizes(AnsCnt, 1)
                Else
                    'Move the object
                    AnsPicture.Top = AnsCnt * 10
                    AnsPicture.Left = AnsCnt * 10
                End If

                'Rename the answer shape for the exported image
                AnsPicture.Name = "PSPic" & (AnsCnt + 1).ToString

                'Add the letter label to the group
                LetterText = CurSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, -1000, 100, 50, 30)
                LetterText.Name = "PSText" & (AnsCnt + 1).ToString

                LetterText.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
                LetterText.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone

                LetterText.TextFrame.TextRange.Text = BulletList(AnsCnt)
                LetterText.TextFrame.TextRange.Font.Size = 24
                LetterText.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
                LetterText.Top = AnsPicture.Top - LetterText.Height
                LetterText.Left = AnsPicture.Left

                'Add the arrow to the group
                CurArrow = CurSlide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeCurvedRightArrow, -1000, 100, 15, 40)
                CurArrow.Name = "PSArrow" & (AnsCnt + 1).ToString

                CurArrow.Top = LetterText.Top + 20
                CurArrow.Left = LetterText.Left - 15


                'Create the group
                ReDim ArrowGroup(2)
                ArrowGroup(0) = "PSPic" & (AnsCnt + 1).ToString
                ArrowGroup(1) = "PSText" & (AnsCnt + 1).ToString
                ArrowGroup(2) = "PSArrow" & (AnsCnt + 1).ToString


                ArrowElems = ArrowGroup

                PicChoiceGroup = CurSlide.Shapes.Range(ArrowElems).Group

                'Tag the group with a unique id
                PicChoiceGroup.Tags.Add("PCIndex", AnsCnt.ToString)

                ' PCIndex above is always zero-based; only the group name follows ZeroBased.
                If CurSlide.Tags.Item("ZeroBased") = "True" Then
                    PicChoiceGroup.Name = "Picture Choice " & AnsCnt.ToString
                Else
                    PicChoiceGroup.Name = "Picture Choice " & (AnsCnt + 1).ToString
                End If

            End If

            ' This runs even when the answer was skipped; resetting the variables below stops the
            ' next answer from reusing these shapes.
            ReleaseCOMObjects(AnsPicture)
            ReleaseCOMObjects(CurArrow)
            ReleaseCOMObjects(LetterText)
            ReleaseCOMObjects(PicChoiceGroup)

            AnsPicture = Nothing
            CurArrow = Nothing
            LetterText = Nothing
            PicChoiceGroup = Nothing
        Next

        LetterText = Nothing
        AnsPicture = Nothing
        CurArrow = Nothing
        PicChoiceGroup = Nothing


    End Sub

End Class
End Namespace
