Imports System.Runtime.InteropServices.Marshal
Imports powerpoint = Microsoft.Office.Interop.PowerPoint
Imports excel = Microsoft.Office.Interop.Excel
Imports office = Microsoft.Office.Core
Imports msppt = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
''' <summary>
''' Converts a session folder in two passes. tpzNeedsConverted spots the old database files.
''' tpzConvert reads them through OLE DB into TPSession.xml, building on CreateSessionNode and
''' CreateConvertPartList. ConvertTPSessionTo2008Format then reloads that file, assigns participant
''' ids and per-response points, and hands off to Backup2006Session to archive and rezip the
''' session. GetXMLVersion reads back the xmlversion attribute that the second pass writes.
''' </summary>
Module SessionConversions
#Region " Function GetXMLVersion "

    ''' <summary>
    ''' This function determines the XML Version of the given session.
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetXMLVersion(ByVal Path As String) As String
        Dim XMLDoc As New Xml.XmlDocument
        Dim XMLNode As Xml.XmlElement
        Dim sVersion As String = ""

        ' If the file is missing or is not well-formed XML, only a message is shown. XMLNode stays
        ' Nothing and the next block falls back to the empty default.
        Try
            XMLDoc.Load(Path)
            ' SelectSingleNode on the document itself matches only when the root element is named
            ' session, so any other root also leaves XMLNode as Nothing.
            XMLNode = XMLDoc.SelectSingleNode("session")
        Catch ex As Exception
            ControlModule.TPMessageBox(DISPLAYTEXT("CtlMod-ContSessionMsg"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try

        Try
            ' GetAttribute gives an empty string when xmlversion is absent, and a Nothing node
            ' throws here into the empty Catch. Callers therefore get "" both for files that never
            ' went through the 2008 step and for unreadable files.
            sVersion = XMLNode.GetAttribute("xmlversion")
        Catch ex As Exception

        End Try

        XMLNode = Nothing
        XMLDoc = Nothing

        Return sVersion
    End Function

#End Region

#Region " Sub CXML "

    ''' <summary>
    ''' This function corrects any string errors that might have come from weird locations
    ''' </summary>
    ''' <param name="CurString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CXMLStr(ByVal CurString As String) As String
        ' Tabs and vertical tabs become spaces before the ends are trimmed, so "  A" & vbTab & "B"
        ' & vbVerticalTab comes back as "A B". Vertical tab is not a legal character in XML 1.0
        ' text, so leaving it in would make the XML writer reject the session. A Nothing argument
        ' throws on Replace, which is why tpzConvert checks IsDBNull before most calls.
        CurString = Trim(CurString.Replace(vbVerticalTab, " ").Replace(vbTab, " "))
        Return CurString
    End Function

#End Region

#Region " NeedsConverted "

    ''' <summary>
    ''' This function will look at a session file to determine if it needs to be converted to 
    ''' XML or has already been converted.
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function tpzNeedsConverted(ByVal Path As String) As Boolean
        Dim Files() As String
        Dim i As Integer
        Dim Current As String

        ' GetFiles throws if the folder does not exist; an empty folder yields no names and the
        ' function returns False.
        Files = IO.Directory.GetFiles(Path)

        For i = 0 To Files.Length - 1
            If Files(i).Length > 2 Then
                ' Only the last three characters are compared, lower-cased, so "TP.DBC" matches
                ' through "dbc", as would any name merely ending in those letters. The first match
                ' returns True at once.
                Current = LCase(Right(Files(i), 3))
                Select Case Current
                    ' This is the same extension set that the deletion loops in tpzConvert use, so
                    ' a folder keeps reporting True until that final cleanup has run.
                    Case "bak", "dcx", "dbc", "dbt", "dbf", "fpt", "cdx", "dct", "tbk"
                        'old style database file found
                        Return True
                End Select
            End If
        Next
        Return False
    End Function

#End Region

#Region " CreateSessionNode "

    ''' <summary>
    ''' This function loads up the XML for the session document
    ''' </summary>
    ''' <param name="XMLDoc"></param>
    ''' <remarks></remarks>
    Private Sub CreateSessionNode(ByRef XMLDoc As Xml.XmlDocument)

        ' XMLDoc is ByRef, so the caller's variable is replaced by this fresh document and
        ' whatever it referred to before is dropped.
        XMLDoc = New Xml.XmlDocument
        XMLDoc.PreserveWhitespace = False
        Dim SessionElm As Xml.XmlElement

        SessionElm = XMLDoc.CreateElement("session")
        ' The id is a new GUID written as 32 uppercase hex digits with the hyphens removed.
        SessionElm.SetAttribute("id", System.Guid.NewGuid.ToString().Replace("-", "").ToUpper)
        SessionElm.SetAttribute("name", "")
        SessionElm.SetAttribute("application", "TurningPoint")
        XMLDoc.AppendChild(SessionElm)

        Dim QuesElm As Xml.XmlElement

        QuesElm = XMLDoc.CreateElement("questions")
        ' The count starts at "0" and tpzConvert adds one for each question it appends.
        QuesElm.SetAttribute("count", "0")
        SessionElm.AppendChild(QuesElm)

        ' tpzConvert finds these two empty containers with SelectSingleNode and skips appending
        ' when they are missing, so without them ranking and feedback rows would be silently lost.
        SessionElm.AppendChild(XMLDoc.CreateElement("ranking"))
        SessionElm.AppendChild(XMLDoc.CreateElement("userfeedback"))

        QuesElm = XMLDoc.CreateElement("questions")

        SessionElm = Nothing
        QuesElm = Nothing

    End Sub

#End Region

#Region " Sub tpzConvert "

    ''' <summary>
    ''' This function converts an old style TurningPoint Session to a new style Session in XML style format
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function tpzConvert(ByVal Path As String) As Boolean
        Dim strConn, sSQL As String
        ' FirstRun starts False and is set True after the first question row, so LocationData
        ' captures the response groups of the first slide only.
        Dim FirstRun As Boolean
        Dim mSQLCmd As OleDb.OleDbCommand
        Dim mSQLCmd2 As OleDb.OleDbCommand
        Dim mDataReader As OleDb.OleDbDataReader
        Dim mDataReader2 As OleDb.OleDbDataReader
        Dim mDBConn As OleDb.OleDbConnection
        Dim mDBConn2 As OleDb.OleDbConnection
        Dim Files() As String
        Dim nCount As Integer
        ' Stays Nothing until the first question is read; when it is still Nothing, tpzConvert
        ' falls back to a single Auto range of devices 1 to 5.
        Dim LocationData(,) As String
        Dim XLSText As String
        Dim XMLDoc As Xml.XmlDocument
        Dim XMLFrag As Xml.XmlDocumentFragment
        Dim XMLElm As Xml.XmlElement
        Dim RootElm As Xml.XmlElement
        Dim CurElm As Xml.XmlElement
        Dim XMLAtt As Xml.XmlAttribute
        Dim QCnt As Integer
        Dim P As Integer
        Dim Q As Integer
        Dim XMLText As Xml.XmlElement
        Dim Progress As frmProgress
        Dim oResponse As Xml.XmlElement
        Dim SubElm As Xml.XmlElement
        Dim i, ii As Integer
        Dim SOldStyle As String
        ' Starts as Nothing so the Finally block can tell whether Excel is still open after an
        ' exception.
        Dim xlWorkBooks As excel.Application = Nothing

        ' Opens the database container TP.dbc inside the session folder through the vfpoledb OLE
        ' DB provider.
        strConn = "Provider=vfpoledb.1;Data Source=" & Path & "\TP.dbc;Password=MyPassWord;Collating Sequence=machine"
        mDBConn = New OleDb.OleDbConnection(strConn)
        ' A second connection on the same string carries the per-row answer and rankitems queries.
        ' An OLE DB connection allows only one open data reader, and the outer reader stays open
        ' while those queries run.
        mDBConn2 = New OleDb.OleDbConnection(strConn)
        mSQLCmd2 = New OleDb.OleDbCommand
        ' The file list is taken before TPSession.xml is written, so the later xls search and
        ' deletion loops work only on files that existed at the start.
        Files = IO.Directory.GetFiles(Path)
        Progress = New frmProgress

        Try
            Dim SOldCols() As String
            Dim Temp() As String

            ' Any earlier TPSession.xml is deleted, so the Exists test just after it always passes
            ' and the document is rebuilt from the database every time.
            If IO.File.Exists(Path & "\TPSession.xml") Then
                IO.File.Delete(Path & "\TPSession.xml")
            End If
            If Not IO.File.Exists(Path & "\TPSession.xml") Then

                ' Rows are counted first only to set the progress bar maximum. Val turns the count
                ' into a number, giving 0 if it is not numeric.
                sSQL = "SELECT count(*) as cnt FROM question"
                mSQLCmd = New OleDb.OleDbCommand(sSQL, mDBConn)
                mDBConn.Open()
                mDataReader = mSQLCmd.ExecuteReader
                QCnt = 0
                Q = 0

                If mDataReader.Read Then
                    QCnt = Val(mDataReader("cnt"))
                Else
                    'no slides
                End If

                ' Closed so the same connection can be reopened for the main question reader
                ' below.
                mDBConn.Close()

                i = 1

                Progress.lblCaption.Text = DISPLAYTEXT("SessionConv-ProgressConvert")
                Progress.PBar.Value = 0
                Progress.PBar.Maximum = QCnt

                Progress.Show()
                ' DoEvents lets the progress form paint before the long, blocking conversion
                ' starts.
                Application.DoEvents()

                sSQL = "SELECT * FROM question"
                mSQLCmd = New OleDb.OleDbCommand(sSQL, mDBConn)
                mDBConn.Open()
                mDBConn2.Open()
                mSQLCmd2.Connection = mDBConn2
                mDataReader = mSQLCmd.ExecuteReader

                ' With no question rows the result is False and no session document is created.
                If mDataReader.Read Then

                    ' Must run before the loop, since every element below is created from XMLDoc
                    ' and appended under its questions node.
                    CreateSessionNode(XMLDoc) 'create base session

                    Do
                        'Progress bar
                        Q = Q + 1
                        ' Q rises by one per question row, matching the maximum set from the count
                        ' query.
                        Progress.PBar.Value = Q

                        'slide loop
                        XMLFrag = XMLDoc.CreateDocumentFragment
                        XMLElm = XMLDoc.CreateElement("question")
                        ' The old uniqueid becomes slideid; id and value are written empty here.
                        XMLElm.SetAttribute("slideid", Trim(mDataReader("uniqueid")))
                        XMLElm.SetAttribute("id", "")
                        XMLElm.SetAttribute("order", mDataReader("order"))
                        XMLElm.SetAttribute("value", "")
                        ' A null slidetype defaults to "Q". The demo attribute is "True" only when
                        ' slidetype equals "D", and is left off entirely when slidetype is null.
                        XMLElm.SetAttribute("type", IIf(IsDBNull(mDataReader("slidetype")), "Q", Trim(mDataReader("slidetype"))))
                        If Not IsDBNull(mDataReader("slidetype")) Then
                            XMLElm.SetAttribute("demo", IIf(mDataReader("slidetype") = "D", "True", "False"))
                        End If
                        CurElm = XMLDoc.CreateElement("topic")
                        XMLElm.AppendChild(CurElm)
                        CurElm.SetAttribute("id", "")
                        CurElm.InnerText = ""

                        CurElm = XMLDoc.CreateElement("ppt")
                        XMLElm.AppendChild(CurElm)
                        ' The ppt element carries the presentation's unique id as an attribute and
                        ' its cleaned file name, or an empty string, as text.
                        CurElm.SetAttribute("id", Trim(mDataReader("presuniqueid")))
                        CurElm.InnerText = IIf(IsDBNull(mDataReader("pptpresnam")), "", CXMLStr(mDataReader("pptpresnam")))

                        CurElm = XMLDoc.CreateElement("text")
                        XMLElm.AppendChild(CurElm)
                        CurElm.InnerText = IIf(IsDBNull(mDataReader("question")), "", CXMLStr(mDataReader("question")))

                        CurElm = XMLDoc.CreateElement("alias")
                        XMLElm.AppendChild(CurElm)
                        CurElm.InnerText = IIf(IsDBNull(mDataReader("title")), "", CXMLStr(mDataReader("title")))

                        CurElm = XMLDoc.CreateElement("date")
                        XMLElm.AppendChild(CurElm)
                        ' Date and time come from the same datetime column, formatted with the
                        ' current culture; a null value uses the moment of conversion instead.
                        CurElm.InnerText = IIf(IsDBNull(mDataReader("datetime")), Now.ToShortDateString, Convert.ToDateTime(mDataReader("datetime")).ToShortDateString)

                        CurElm = XMLDoc.CreateElement("time")
                        XMLElm.AppendChild(CurElm)
                        CurElm.InnerText = IIf(IsDBNull(mDataReader("datetime")), Now.ToLongTimeString, Convert.ToDateTime(mDataReader("datetime")).ToLongTimeString)

                        CurElm = XMLDoc.CreateElement("answers")
                        XMLElm.AppendChild(CurElm)
                        ' The answers count is copied from numanswers, not from the number of
                        ' answer rows actually found.
                        CurElm.SetAttribute("count", mDataReader("numanswers"))

                        sSQL = "SELECT * FROM answer WHERE answergrp = ?"
                        ' Any reader left open on the second connection is closed first, because
                        ' the next ExecuteReader on it would fail while one is still open.
                        If Not mDataReader2 Is Nothing Then
                            If mDataReader2.IsClosed = False Then
                                mDataReader2.Close()
                            End If
                        End If
                        mSQLCmd2.CommandText = sSQL
                        mSQLCmd2.Parameters.Clear()
                        ' OLE DB placeholders are positional, so the single ? receives this one
                        ' value whatever the parameter name. Clear stops values from earlier rows
                        ' from piling up.
                        mSQLCmd2.Parameters.AddWithValue("answergrp", mDataReader("answergrp"))
                        mDataReader2 = mSQLCmd2.ExecuteReader

                        If mDataReader2.Read Then

                            Do
                                SubElm = XMLDoc.CreateElement("answer")
                                CurElm.AppendChild(SubElm)
                                ' Each answer field sits in its own Try, so a missing or
                                ' unconvertible column gives an empty value instead of aborting
                                ' the whole conversion.
                                Try
                                    SubElm.SetAttribute("value", IIf(IsDBNull(mDataReader2("answervalu")), "", Trim(mDataReader2("answervalu"))))
                                Catch
                                    SubElm.SetAttribute("value", "")
                                End Try

                                'text
                                XMLText = XMLDoc.CreateElement("text")
                                SubElm.AppendChild(XMLText)

                                Try
                                    XMLText.InnerText = IIf(IsDBNull(mDataReader2("answer")), "", CXMLStr(mDataReader2("answer")))
                                Catch
                                    XMLText.InnerText = ""
                                End Try

                                XMLText = XMLDoc.CreateElement("alias")
                                SubElm.AppendChild(XMLText)

                                Try
                                    XMLText.InnerText = IIf(IsDBNull(mDataReader2("chartlabel")), "", CXMLStr(mDataReader2("chartlabel")))
                                Catch
                                    XMLText.InnerText = ""
                                End Try

                            Loop While mDataReader2.Read
                            mDataReader2.Close()
                        End If

                        ' The responses element is filled below with pairs of elements: one
                        ' response and one times element for each group in the old responses
                        ' column.
                        CurElm = XMLDoc.CreateElement("responses")
                        XMLElm.AppendChild(CurElm)

                        'split the string into pieces
                        SOldCols = Split(mDataReader("responses"), "/")

                        XMLElm.SetAttribute("starttime", "0")
                        XMLElm.SetAttribute("endtime", "0")

                        ' LocationData is sized only on the first question, with one row per group
                        ' and three columns; ReDim Preserve on a Nothing array simply allocates
                        ' it.
                        If Not FirstRun Then
                            P = UBound(SOldCols)
                            ReDim Preserve LocationData(P, 2)
                        End If

                        For P = 0 To UBound(SOldCols)

                            ' Each group yields a response element and a times element appended
                            ' side by side, which ConvertTPSessionTo2008Format later reads back by
                            ' element name.
                            SubElm = XMLDoc.CreateElement("response")
                            oResponse = XMLDoc.CreateElement("times")
                            CurElm.AppendChild(SubElm)
                            CurElm.AppendChild(oResponse)

                            Temp = Split(SOldCols(P), ",")
                            SOldStyle = ""
                            '0 - location
                            '1 - start
                            '2 - end
                            '3 - response
                            Try
                                ' A location below 33 gets a "COM" prefix, so "5" becomes "COM5"
                                ' while "40" stays "40". The comparison converts the text to a
                                ' number, so a non-numeric location throws into the outer Catch
                                ' and leaves the attributes unset.
                                SubElm.SetAttribute("location", IIf(Temp(0) < 33, "COM" & Temp(0), Temp(0)))
                                oResponse.SetAttribute("location", IIf(Temp(0) < 33, "COM" & Temp(0), Temp(0)))

                                Try
                                    ' The inner Try keeps groups with fewer than three fields from
                                    ' losing the location attributes already set.
                                    SubElm.SetAttribute("start", Temp(1))
                                    SubElm.SetAttribute("end", Temp(2))
                                    oResponse.SetAttribute("start", Temp(1))
                                    oResponse.SetAttribute("end", Temp(2))
                                Catch
                                End Try

                                ' One "0;" is added for each device number from start through end
                                ' inclusive. For "5,1,3" this gives "0;0;0;" and then
                                ' "COM5,1,3,0;0;0;". If start or end is missing or not numeric,
                                ' the outer Catch leaves SOldStyle empty.
                                For ii = Temp(1) To Temp(2)
                                    SOldStyle = SOldStyle & "0" & ";"
                                Next
                                SOldStyle = IIf(Temp(0) < 33, "COM" & Temp(0), Temp(0)) & "," & Temp(1) & "," & Temp(2) & "," & SOldStyle

                            Catch e As Exception
                            End Try

                            ' The response element keeps the whole original group text, while the
                            ' times element receives the generated zero-filled string.
                            SubElm.InnerText = CXMLStr(SOldCols(P))
                            oResponse.InnerText = CXMLStr(SOldStyle)

                            'remember the location/start/end values of the first slide
                            If Not FirstRun AndAlso UBound(Temp) >= 2 Then
                                LocationData(P, 0) = Temp(0)
                                LocationData(P, 1) = Temp(1)
                                LocationData(P, 2) = Temp(2)
                            End If
                        Next

                        ' Set after the row so the sizing and capture above run for the first
                        ' question only.
                        FirstRun = True
                        XMLFrag.AppendChild(XMLElm)
                        RootElm = XMLDoc.DocumentElement.SelectSingleNode("questions")
                        If Not RootElm Is Nothing Then
                            XMLAtt = RootElm.GetAttributeNode("count")
                            ' The count is read back and increased by one, "0" to "1" and so on,
                            ' so it matches the questions appended.
                            RootElm.SetAttribute("count", Val(XMLAtt.Value) + 1)
                            RootElm.AppendChild(XMLFrag)
                        End If

                    Loop While mDataReader.Read

                    mDataReader.Close()

                    'ranking
                    sSQL = "SELECT * FROM ranking"
                    ' mSQLCmd is reused on the first connection, which is free now that the
                    ' question reader is closed.
                    mSQLCmd.CommandText = sSQL
                    mDataReader = mSQLCmd.ExecuteReader

                    If mDataReader.Read Then
                        Do
                            XMLFrag = XMLDoc.CreateDocumentFragment
                            XMLElm = XMLDoc.CreateElement("group")
                            ' Each ranking row becomes a group with its id and maximum scale.
                            ' xtitle and ytitle are passed straight to CXMLStr; only ztitle gets a
                            ' null check.
                            XMLElm.SetAttribute("id", mDataReader("rankid"))
                            XMLElm.SetAttribute("scale", mDataReader("maxscale"))

                            CurElm = XMLDoc.CreateElement("xtitle")
                            XMLElm.AppendChild(CurElm)
                            CurElm.InnerText = CXMLStr(mDataReader("xtitle"))

                            CurElm = XMLDoc.CreateElement("ytitle")
                            XMLElm.AppendChild(CurElm)
                            CurElm.InnerText = CXMLStr(mDataReader("ytitle"))

                            CurElm = XMLDoc.CreateElement("ztitle")
                            XMLElm.AppendChild(CurElm)
                            CurElm.InnerText = IIf(IsDBNull(mDataReader("ztitle")), "", CXMLStr(mDataReader("ztitle")))

                            CurElm = XMLDoc.CreateElement("items")
                            XMLElm.AppendChild(CurElm)

                            'sub-loop
                            sSQL = "SELECT * FROM rankitems WHERE rankid = ?"
                            If Not mDataReader2 Is Nothing Then
                                If mDataReader2.IsClosed = False Then
                                    mDataReader2.Close()
                                End If
                            End If
                            mSQLCmd2.CommandText = sSQL
                            mSQLCmd2.Parameters.Clear()
                            mSQLCmd2.Parameters.AddWithValue("rankid", mDataReader("rankid"))
                            mDataReader2 = mSQLCmd2.ExecuteReader

                            ' nCount counts the rankitems rows actually read, so unlike answers
                            ' this count matches the item elements written.
                            nCount = 0

                            If mDataReader2.Read Then
                                Do
                                    nCount = nCount + 1
                                    SubElm = XMLDoc.CreateElement("item")
                                    CurElm.AppendChild(SubElm)
                                    ' x, y and z are copied unchanged from the row into
                                    ' attributes.
                                    SubElm.SetAttribute("x", mDataReader2("x"))
                                    SubElm.SetAttribute("y", mDataReader2("y"))
                                    SubElm.SetAttribute("z", mDataReader2("z"))
                                    SubElm.InnerText = CXMLStr(mDataReader2("itemtitle"))
                                Loop While mDataReader2.Read
                                mDataReader2.Close()
                            End If

                            CurElm.SetAttribute("count", nCount.ToString)

                            XMLFrag.AppendChild(XMLElm)
                            RootElm = XMLDoc.DocumentElement.SelectSingleNode("ranking")
                            If Not RootElm Is Nothing Then
                                RootElm.AppendChild(XMLFrag)
                            End If

                        Loop While mDataReader.Read
                    End If
                    ' Closed here whether or not any ranking rows existed, freeing the first
                    ' connection for the partques query.
                    mDataReader.Close()

                    'userfeedback
                    sSQL = "SELECT * FROM partques"
                    mSQLCmd.CommandText = sSQL
                    mDataReader = mSQLCmd.ExecuteReader

                    If mDataReader.Read Then
                        Do
                            XMLFrag = XMLDoc.CreateDocumentFragment
                            ' Each partques row becomes a feedback element with its unitid and
                            ' input text. Location and time are left empty, and
                            ' ConvertTPSessionTo2008Format later removes unitid and location.
                            XMLElm = XMLDoc.CreateElement("feedback")
                            XMLElm.SetAttribute("location", "")
                            XMLElm.SetAttribute("unitid", mDataReader("unitid"))
                            XMLElm.SetAttribute("time", "")
                            XMLElm.InnerText = mDataReader("input")
                            XMLFrag.AppendChild(XMLElm)
                            RootElm = XMLDoc.DocumentElement.SelectSingleNode("userfeedback")
                            If Not RootElm Is Nothing Then
                                RootElm.AppendChild(XMLFrag)
                            End If
                        Loop While mDataReader.Read
                    End If

                    ' True is set only when question rows were found; a later exception still
                    ' resets the result to False in the Catch.
                    tpzConvert = True 'converted correctly
                Else
                    tpzConvert = False
                End If
            End If
            ' Both connections are closed before the database files are deleted below; calling
            ' Close again in Finally on a closed connection has no further effect.
            mDBConn.Close()
            mDBConn2.Close()

            'find the xls file (the old files are deleted once the new session file is written)
            For P = 0 To UBound(Files)
                If Files(P).Length > 2 Then
                    Select Case LCase(Right(Files(P), 3))
                        Case "bak", "dcx", "dbc", "dbt", "dbf", "fpt", "cdx", "dct", "tbk"
                            'thrown away once the new session file is written
                        Case "xls"
                            XLSText = Files(P)
                        Case "tpg"
                    End Select
                End If
            Next

            'Create the Partlist
            If Not XLSText = "" Then
                xlWorkBooks = New excel.Application
                ' The workbook is opened in a new Excel instance and its first sheet is
                ' unprotected so its cells can be copied.
                xlWorkBooks.Workbooks._Open(XLSText)
                Dim xlWorkSheet As excel.Worksheet
                xlWorkSheet = xlWorkBooks.ActiveWorkbook.Sheets(1)
                xlWorkSheet.Unprotect()
                ' Row 1 is skipped as a header, and columns A to T are taken down to the used row
                ' count, so ten used rows give "A2:T10".
                xlWorkSheet.Columns.Range("A2:T" & xlWorkSheet.UsedRange.Rows.Count).Copy()

                Dim dd As DataObject
                dd = Clipboard.GetDataObject
                ' Excel puts copied cells on the clipboard as text with tabs between columns and
                ' line breaks between rows, which CreateConvertPartList splits back apart.
                Dim XLSString As String = CStr(dd.GetData("System.String", True))
                ' A copy that holds only tabs and line breaks counts as an empty sheet, and the
                ' participant list is then built from the response ranges instead.
                If XLSString.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "") = "" Then
                    Clipboard.SetDataObject("")
                    ' The clipboard is cleared and copy mode cancelled, then every workbook is
                    ' closed without saving. This discards the unprotect, and Excel quits without
                    ' leaving copied data behind.
                    xlWorkBooks.CutCopyMode = False
                    For P = 1 To xlWorkBooks.Workbooks.Count
                        xlWorkBooks.Workbooks(P).Close(False)
                    Next
                    xlWorkBooks.Quit()
                    ReleaseCOMObjects(xlWorkSheet)
                    ReleaseCOMObjects(xlWorkBooks)
                    ' Setting the variable to Nothing tells the Finally block that Excel has
                    ' already been shut down.
                    xlWorkBooks = Nothing
                    If LocationData Is Nothing Then
                        ' The default is a single Auto range of devices 1 through 5, which becomes
                        ' five participants with unitids 1 to 5.
                        ReDim Preserve LocationData(0, 2)
                        LocationData(0, 0) = "Auto"
                        LocationData(0, 1) = "1"
                        LocationData(0, 2) = "5"
                    End If
                    CreateConvertPartList(LocationData, XMLDoc)
                Else
                    Clipboard.SetDataObject("")
                    xlWorkBooks.CutCopyMode = False
                    For P = 1 To xlWorkBooks.Workbooks.Count
                        xlWorkBooks.Workbooks(P).Close(False)
                    Next
                    xlWorkBooks.Quit()
                    ' Here Locations is Nothing and the copied text is parsed instead, with
                    ' Convert True selecting the spreadsheet branch.
                    CreateConvertPartList(Nothing, XMLDoc, True, XLSString)
                    ReleaseCOMObjects(xlWorkSheet)
                    ReleaseCOMObjects(xlWorkBooks)
                    xlWorkBooks = Nothing
                End If
            Else
                If LocationData Is Nothing Then
                    ReDim Preserve LocationData(0, 2)
                    LocationData(0, 0) = "Auto"
                    LocationData(0, 1) = "1"
                    LocationData(0, 2) = "5"
                End If
                CreateConvertPartList(LocationData, XMLDoc)
            End If

            ' A null encoding makes XmlTextWriter write UTF-8, and Formatting.None writes the
            ' document without indentation.
            Dim XMLWrite As New Xml.XmlTextWriter(Path & "\TPSession.xml", Nothing)
            XMLWrite.Formatting = Xml.Formatting.None
            XMLDoc.Save(XMLWrite)
            XMLWrite.WriteEndDocument()
            XMLWrite.Close()
            XMLWrite = Nothing

            ' The spreadsheet is deleted only after the new session file has been saved.
            If Not XLSText = "" Then
                IO.File.Delete(XLSText)
            End If

            'delete the old database files now that the new session file is written
            For P = 0 To UBound(Files)
                If Files(P).Length > 2 Then
                    Select Case LCase(Right(Files(P), 3))
                        Case "bak", "dcx", "dbc", "dbt", "dbf", "fpt", "cdx", "dct", "tbk"
                            System.IO.File.Delete(Files(P))
                    End Select
                End If
            Next

        Catch ex As Exception
            ' Any failure above, including in the participant list and the file writes, ends with
            ' False and the full exception text shown in a message.
            tpzConvert = False
            ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Finally
            mDBConn.Close()
            mDBConn2.Close()
            ' Excel is still referenced here only when an exception interrupted the spreadsheet
            ' step. DisplayAlerts is turned off so Quit does not stop on a save prompt.
            If Not xlWorkBooks Is Nothing Then
                Try
                    xlWorkBooks.DisplayAlerts = False
                    xlWorkBooks.Quit()
                Catch
                End Try
                ReleaseCOMObjects(xlWorkBooks)
            End If
            ' The progress form is closed on both the success and failure paths.
            If Progress.Visible Then
                Progress.Close()
            End If
        End Try
        Progress = Nothing
        mDBConn = Nothing
        mDBConn2 = Nothing
        mDataReader = Nothing
        mDataReader2 = Nothing
        mSQLCmd = Nothing
        mSQLCmd2 = Nothing
        XMLDoc = Nothing
        RootElm = Nothing
        XMLElm = Nothing
        CurElm = Nothing
        XMLText = Nothing
        SubElm = Nothing
        XMLFrag = Nothing
        XMLAtt = Nothing
    End Function

#End Region

#Region " CreatePartLists "

    ''' <summary>
    ''' This function creates the portion of the XML that holds the participant list.
    ''' </summary>
    ''' <param name="Locations"></param>
    ''' <param name="oDoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateConvertPartList(ByVal Locations(,) As String, ByRef oDoc As Xml.XmlDocument, Optional ByVal Convert As Boolean = False, Optional ByRef XLSText As String = "") As Boolean
        ' Builds a participantlist element with its header items and participants, then appends it
        ' as the last child of the session root. With Convert False the ranges in Locations are
        ' expanded into participants; with Convert True the tab-separated text in XLSText is
        ' parsed instead.
        Dim XMLDP As Xml.XmlElement
        Dim oFrag As Xml.XmlDocumentFragment
        Dim bFirst As Boolean = False
        Dim p, low, high, g As Integer
        Dim i As Integer
        Dim oElm As Xml.XmlElement
        Dim oChildElm As Xml.XmlElement
        Dim oFieldElm As Xml.XmlElement

        oFrag = oDoc.CreateDocumentFragment
        ' The result starts True and only the Catch sets it False.
        CreateConvertPartList = True

        Try
            XMLDP = oDoc.CreateElement("participantlist")
            oFrag.AppendChild(XMLDP)

            oElm = oDoc.CreateElement("headeritems")
            ' The two fixed header items, Location and Device #, are always written first.
            oElm.SetAttribute("count", 2)

            oChildElm = oDoc.CreateElement("item")
            oChildElm.InnerText = "Location"
            oChildElm.SetAttribute("type", "field")
            oElm.AppendChild(oChildElm)

            oChildElm = oDoc.CreateElement("item")
            oChildElm.InnerText = "Device #"
            oChildElm.SetAttribute("type", "field")
            oElm.AppendChild(oChildElm)

            If Convert Then
                Dim arrfields() As String
                ' The eighteen field labels come from DISPLAYTEXT by key, so the header wording
                ' follows those entries rather than the element names used for participants below.
                arrfields = Split("FieldFName,FieldLName,FieldDevID,FieldVote,FieldAdd1,FieldAdd2,FieldCity,FieldState,FieldPostal,FieldCountry,FieldPhone,FieldMobile,FieldFax,FieldCompany,FieldTitle,FieldEmail,FieldDept,FieldStudID", ",")
                For i = 0 To UBound(arrfields)
                    oChildElm = oDoc.CreateElement("item")
                    oChildElm.InnerText = DISPLAYTEXT(arrfields(i))
                    oChildElm.SetAttribute("type", "field")
                    oElm.AppendChild(oChildElm)
                Next
                ' After the loop, i is one past the last index, 18, so the count becomes 20: the
                ' two fixed items plus the eighteen labels.
                oElm.SetAttribute("count", i + 2)
            End If
            XMLDP.AppendChild(oElm)

            oElm = oDoc.CreateElement("participants")

            If Convert = False Then
                ' Locations must hold at least one row here; a Nothing array makes UBound throw,
                ' and the Catch returns False after a message.
                For p = 0 To UBound(Locations)
                    ' Only columns 1 and 2, the start and end device numbers, are used. The
                    ' location in column 0 is ignored and every participant gets "Auto".
                    low = Val(Locations(p, 1))
                    high = Val(Locations(p, 2))

                    ' Each range expands to one participant per device number, with g as the
                    ' running total. For example, rows ("COM5","1","3") and ("40","4","5") give
                    ' unitids 1 to 5 and a count of 5.
                    For i = low To high
                        oChildElm = oDoc.CreateElement("participant")

                        oChildElm.SetAttribute("location", "Auto")
                        oChildElm.SetAttribute("unitid", i.ToString)
                        oChildElm.SetAttribute("id", "")

                        oElm.AppendChild(oChildElm)
                        g = g + 1
                    Next
                Next
            Else

                Dim sEntry() As String 'actual info
                Dim pEntry() As String 'placement info
                ' arrfields names the XML element for each slot of sEntry, index 0 through 18.
                Dim arrfields() As String = Split("location,unitid,firstname,lastname,id,team,weight,company,title,address1,address2,city,stateprovince,zippostalcode,country,phone1,mobile,fax,email", ",")
                ' arrorder maps a spreadsheet column index to a slot in sEntry. Column 2 goes to
                ' slot 3 (lastname), column 3 to slot 2 (firstname), column 12 to slot 8 (title)
                ' and column 18 to slot 14 (country).
                Dim arrorder() As String = Split("1,0,3,2,4,5,6,9,10,11,12,13,8,7,15,16,17,18,14", ",")
                Dim xlsarr() As String = Split(XLSText, vbCrLf)

                For i = 0 To UBound(xlsarr)
                    ' g counts every non-blank line, even one with fewer than two columns that
                    ' adds no participant, so the count can exceed the participants written.
                    If Not xlsarr(i).Replace(vbCrLf, "").Replace(vbTab, "") = "" Then
                        g = g + 1
                        ' Column 0 of a line is the unitid and column 1 is not read. Columns 2 to
                        ' 18 are mapped through arrorder, and anything past column 18 is dropped.
                        pEntry = Split(xlsarr(i), vbTab)
                        If UBound(pEntry) >= 1 Then
                            ' ReDim gives each line a fresh array of empty slots, so values from
                            ' the previous participant do not carry over.
                            ReDim sEntry(18)
                            For p = 2 To UBound(pEntry)
                                If p < 19 Then
                                    sEntry(Val(arrorder(p))) = pEntry(p)
                                End If
                            Next
                            oChildElm = oDoc.CreateElement("participant")
                            oChildElm.SetAttribute("location", "Auto")
                            oChildElm.SetAttribute("unitid", pEntry(0))
                            oChildElm.SetAttribute("id", "")
                            oElm.AppendChild(oChildElm)
                            For p = 2 To 18
                                ' Empty slots add nothing. Slot 4 becomes the id attribute, slot 5
                                ' (team) is discarded, and every other slot becomes a child
                                ' element named from arrfields.
                                If Not sEntry(p) = "" Then
                                    Select Case p
                                        Case 4
                                            oChildElm.SetAttribute("id", sEntry(p))
                                        Case 5
                                        Case Else
                                            oFieldElm = oDoc.CreateElement(arrfields(p))
                                            oFieldElm.InnerText = sEntry(p)
                                            oChildElm.AppendChild(oFieldElm)
                                    End Select
                                End If
                            Next
                        End If
                    End If
                Next
            End If

            ' The count records g, the total from whichever branch ran.
            oElm.SetAttribute("count", g.ToString)
            XMLDP.AppendChild(oElm)
            oFrag.AppendChild(XMLDP)
            ' The fragment carries participantlist onto the end of the session root element.
            oDoc.DocumentElement.AppendChild(oFrag)
        Catch ex As Exception
            CreateConvertPartList = False
            ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try

        oFrag = Nothing
        XMLDP = Nothing
        oElm = Nothing
        oChildElm = Nothing
        oFieldElm = Nothing

    End Function

#End Region

#Region " Convert TP Session To 2008 Format "

    ''' <summary>
    ''' Reloads TPSession.xml and rewrites it in place. Feedback loses its device attributes,
    ''' participants get ids, and each question's responses are rebuilt as one element per answering
    ''' participant with a points attribute.
    ''' </summary>
    Public Sub ConvertTPSessionTo2008Format(ByVal Directory As String, Optional ByVal SessionName As String = "", Optional ByVal SessionMerge As Boolean = False)
        Dim oDoc As New Xml.XmlDocument
        Dim oElm, oSlideElm, oChildElm As Xml.XmlElement
        Dim ResponseElm As Xml.XmlElement
        Dim AnswerList As New List(Of Xml.XmlElement)
        Dim Parts As Double
        Dim SpeedScoring As Boolean
        Dim CalcParticipantsScore As Double
        Dim SpeedPercentCalc As Double
        ' SingleMultiValues holds the points per answer for the current slide and is reset by
        ' ReDim for each Q, F and H question.
        Dim SingleMultiValues() As Double
        Dim MultiDigCount As Boolean
        ' UniqueIDList holds participant ids in document order. Response position Y is later
        ' mapped to UniqueIDList(Y), so this order must match the order of the response entries.
        Dim UniqueIDList As New ArrayList
        Dim UniqueCounter As Integer = 1
        Dim StartTime As Long
        Dim ParticipantCount As Integer
        Dim X As Integer

        oDoc.Load(Directory & "\TPSession.xml")

        Dim doc As Xml.XmlElement
        doc = oDoc.SelectSingleNode("session")
        ' tpversion takes the running assembly's version; the xmlversion "2008" set next is what
        ' GetXMLVersion reports afterwards.
        doc.SetAttribute("tpversion", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        doc.SetAttribute("xmlversion", "2008")

        '1 - unitids
        doc = oDoc.DocumentElement.SelectSingleNode("userfeedback")
        If Not doc Is Nothing Then
            ' Each child is cast to XmlElement. Load without PreserveWhitespace drops whitespace
            ' nodes, so only element children are expected.
            For Each oSlideElm In doc
                'feedback
                oSlideElm.RemoveAttribute("unitid")
                oSlideElm.RemoveAttribute("location")
            Next
        End If

        '2 - adding unique ids to all new sessions
        doc = oDoc.SelectSingleNode("session").SelectSingleNode("participantlist")
        doc.SetAttribute("plistversion", "2008")
        ' The initial count comes from the participants count attribute and decides when extra
        ' participants must be added for responses.
        ParticipantCount = doc.SelectSingleNode("participants").Attributes("count").Value 'load the initial participant count
        For Each oElm In doc
            If oElm.Name = "headeritems" Then
                'remove the location and device #
                For Each oChildElm In oElm
                    ' Items are only collected here and removed after the loop, since removing
                    ' children while For Each walks them would disturb the walk.
                    If oChildElm.InnerText = "Location" OrElse oChildElm.InnerText = "Device #" Then
                        AnswerList.Add(oChildElm)
                    End If
                    ' A header that already holds a Device ID item marks the list as carrying its
                    ' own ids, which changes how participant ids are assigned below.
                    If oChildElm.InnerText = "Device ID" Then
                        MultiDigCount = True
                    End If
                Next
                ' oCount is taken before removal. A converted two-item header gives 2, plus 1 for
                ' the added Device ID, minus the 2 removed, so the count becomes 1.
                Dim oCount As Integer = oElm.ChildNodes.Count
                For X = 0 To AnswerList.Count - 1
                    oElm.RemoveChild(AnswerList(X))
                Next
                'add the device ID field
                If MultiDigCount = False Then
                    oCount = oCount + 1
                    oChildElm = oDoc.CreateElement("item")
                    oChildElm.SetAttribute("type", "field")
                    oChildElm.InnerText = "Device ID"
                    oElm.AppendChild(oChildElm)
                    oChildElm = Nothing
                End If

                'adjust the header items to be added.
                oElm.SetAttribute("count", oCount - AnswerList.Count)
            End If
            If oElm.Name = "participants" Then
                'change the id if possible
                For Each oChildElm In oElm
                    'get rid of old attributes
                    oChildElm.RemoveAttribute("location")
                    oChildElm.RemoveAttribute("unitid")
                    oChildElm.RemoveAttribute("attendance")
                    ' Without a Device ID header, every participant receives the next free "ID"
                    ' number, skipping any already in UniqueIDList. Three participants get ID1,
                    ' ID2 and ID3 and leave UniqueCounter at 4.
                    If MultiDigCount = False Then
                        If UniqueIDList.Contains("ID" & UniqueCounter) Then
                            Do While UniqueIDList.Contains("ID" & UniqueCounter)
                                If UniqueIDList.Contains("ID" & UniqueCounter) Then
                                    UniqueCounter = UniqueCounter + 1
                                End If
                            Loop
                            UniqueIDList.Add("ID" & UniqueCounter)
                        Else
                            UniqueIDList.Add("ID" & UniqueCounter)
                        End If
                        oChildElm.SetAttribute("id", "ID" & UniqueCounter)
                        UniqueCounter = UniqueCounter + 1
                    ElseIf Not oChildElm.GetAttribute("id") = "" Then
                        UniqueIDList.Add(oChildElm.GetAttribute("id"))
                    Else
                        If UniqueIDList.Contains("ID" & UniqueCounter) Then
                            Do While UniqueIDList.Contains("ID" & UniqueCounter)
                                If UniqueIDList.Contains("ID" & UniqueCounter) Then
                                    UniqueCounter = UniqueCounter + 1
                                End If
                            Loop
                            UniqueIDList.Add("ID" & UniqueCounter)
                        Else
                            UniqueIDList.Add("ID" & UniqueCounter)
                        End If
                        oChildElm.SetAttribute("id", "ID" & UniqueCounter)
                        UniqueCounter = UniqueCounter + 1
                    End If
                Next
            End If
        Next

        '3 - scoring
        doc = oDoc.SelectSingleNode("session").SelectSingleNode("questions")
        For Each oSlideElm In doc
            'it's a unique answer set, require a loop
            Try
                ' A missing speed attribute gives an empty string, which CBool rejects, so speed
                ' scoring defaults to False.
                SpeedScoring = CBool(oSlideElm.GetAttribute("speed"))
            Catch
                SpeedScoring = False
            End Try

            Dim oChildElm2 As Xml.XmlElement
            Dim slideType As String = oSlideElm.GetAttribute("type")

            ' Type M slides are skipped entirely and keep their responses exactly as tpzConvert
            ' wrote them.
            If slideType = "M" Then Continue For

            '3.1 - single answers
            Select Case slideType
                Case "Q" 'close ended exclusive
                    Dim ZeroBased As Boolean
                    If oSlideElm.HasAttribute("zerobased") Then
                        ZeroBased = CBool(oSlideElm.GetAttribute("zerobased"))
                    Else
                        ZeroBased = False
                    End If
                    oChildElm = oSlideElm.SelectSingleNode("answers")
                    ' The array's upper bound is the answer count, so with 4 answers it has slots
                    ' 0 to 4. For one-based slides, slot X holds the points for answer X.
                    ReDim SingleMultiValues(Val(oChildElm.GetAttribute("count")))
                    If ZeroBased Then
                        X = 0
                    Else
                        X = 1
                    End If
                    For Each oChildElm2 In oChildElm
                        ' Each answer's value sets its slot: CORRECT uses the slide's cvalue or
                        ' 100, INCORRECT uses its ivalue or 0, blank or NO VALUE gives 0, and a
                        ' number is taken as the points. For values CORRECT, blank, INCORRECT and
                        ' 25 with no cvalue, slots 1 to 4 become 100, 0, 0 and 25.
                        Select Case oChildElm2.GetAttribute("value").ToUpper
                            Case "CORRECT" 'correct
                                If ZeroBased = False Then
                                    If X = 0 Then
                                        ' CLng of a non-numeric cvalue or ivalue is not caught
                                        ' here, so it ends the whole method with an exception.
                                        If oSlideElm.HasAttribute("cvalue") AndAlso Not oSlideElm.GetAttribute("cvalue") = "" Then
                                            SingleMultiValues(10) = CLng(oSlideElm.GetAttribute("cvalue"))
                                        Else
                                            SingleMultiValues(10) = 100
                                        End If
                                    Else
                                        If oSlideElm.HasAttribute("cvalue") AndAlso Not oSlideElm.GetAttribute("cvalue") = "" Then
                                            SingleMultiValues(X) = CLng(oSlideElm.GetAttribute("cvalue"))
                                        Else
                                            SingleMultiValues(X) = 100
                                        End If
                                    End If
                                Else
                                    If oSlideElm.HasAttribute("cvalue") AndAlso Not oSlideElm.GetAttribute("cvalue") = "" Then
                                        SingleMultiValues(X) = CLng(oSlideElm.GetAttribute("cvalue"))
                                    Else
                                        SingleMultiValues(X) = 100
                                    End If
                                End If
                            Case "INCORRECT" 'incorrect
                                If ZeroBased = False Then
                                    If X = 0 Then
                                        If oSlideElm.HasAttribute("ivalue") AndAlso Not oSlideElm.GetAttribute("ivalue") = "" Then
                                            SingleMultiValues(10) = CLng(oSlideElm.GetAttribute("ivalue"))
                                        Else
                                            SingleMultiValues(10) = 0
                                        End If
                                    Else
                                        If oSlideElm.HasAttribute("ivalue") AndAlso Not oSlideElm.GetAttribute("ivalue") = "" Then
                                            SingleMultiValues(X) = CLng(oSlideElm.GetAttribute("ivalue"))
                                        Else
                                            SingleMultiValues(X) = 0
                                        End If
                                    End If
                                Else
                                    If oSlideElm.HasAttribute("ivalue") AndAlso Not oSlideElm.GetAttribute("ivalue") = "" Then
                                        SingleMultiValues(X) = CLng(oSlideElm.GetAttribute("ivalue"))
                                    Else
                                        SingleMultiValues(X) = 0
                                    End If
                                End If
                            Case "", "NO VALUE"
                                SingleMultiValues(X) = 0
                            Case Else
                                If IsNumeric(oChildElm2.GetAttribute("value")) Then
                                    If Not ZeroBased Then
                                        If X = 0 Then
                                            SingleMultiValues(10) = CLng(oChildElm2.GetAttribute("value"))
                                        Else
                                            SingleMultiValues(X) = CLng(oChildElm2.GetAttribute("value"))
                                        End If
                                    Else
                                        SingleMultiValues(X) = CLng(oChildElm2.GetAttribute("value"))
                                    End If
                                End If
                        End Select
                        X = X + 1
                    Next
                Case "F" 'fill in the blank
                    ' Slot 0 holds the points for a matching keyword and slot 1 the points for a
                    ' non-match.
                    ReDim SingleMultiValues(1)
                    ' A numeric keywords value is used as the points only when the slide also has
                    ' a cvalue; otherwise the points are 0.
                    If IsNumeric(oSlideElm.SelectSingleNode("keywords").Attributes("value").Value) Then
                        If oSlideElm.HasAttribute("cvalue") AndAlso Not oSlideElm.GetAttribute("cvalue") = "" Then
                            SingleMultiValues(0) = CLng(oSlideElm.SelectSingleNode("keywords").Attributes("value").Value)
                        Else
                            SingleMultiValues(0) = 0
                        End If
                    Else
                        ' Unlike the Q case, this match is case-sensitive, so only an exact
                        ' "CORRECT" uses cvalue and ivalue. Any other non-empty text gives 100 and
                        ' 0.
                        Select Case oSlideElm.SelectSingleNode("keywords").Attributes("value").Value.ToString
                            Case "CORRECT" 'correct
                                If oSlideElm.HasAttribute("cvalue") AndAlso Not oSlideElm.GetAttribute("cvalue") = "" Then
                                    SingleMultiValues(0) = CLng(oSlideElm.GetAttribute("cvalue"))
                                Else
                                    SingleMultiValues(0) = 100
                                End If
                                If oSlideElm.HasAttribute("ivalue") AndAlso Not oSlideElm.GetAttribute("ivalue") = "" Then
                                    SingleMultiValues(1) = CLng(oSlideElm.GetAttribute("ivalue"))
                                Else
                                    SingleMultiValues(1) = 0
                                End If
                            Case "INCORRECT", "", "NO VALUE"
                                SingleMultiValues(0) = 0
                                SingleMultiValues(1) = 0
                            Case Else
                                SingleMultiValues(0) = 100
                                SingleMultiValues(1) = 0
                        End Select
                    End If
                Case "H" 'roundtable
                    ' One slot per answer, 0 to count minus 1, each filled with Val of its value,
                    ' so non-numeric values give 0.
                    ReDim SingleMultiValues(Val(oSlideElm.SelectSingleNode("answers").Attributes("count").Value) - 1)
                    X = 0
                    For Each oChildElm2 In oSlideElm.SelectSingleNode("answers")
                        SingleMultiValues(X) = Val(oChildElm2.GetAttribute("value"))
                        X = X + 1
                    Next
            End Select

            ' tpzConvert wrote starttime and endtime as "0"; anything that CLng cannot read also
            ' becomes 0.
            ResponseElm = oSlideElm.SelectSingleNode("responses")

            'get the start/endtimes
            Try
                StartTime = CLng(oSlideElm.GetAttribute("starttime"))
            Catch ex As Exception
                StartTime = 0
            End Try
            Dim SlideEndedTime As Long
            Try
                SlideEndedTime = CLng(oSlideElm.GetAttribute("endtime"))
            Catch ex As Exception
                SlideEndedTime = 0
            End Try

            'remove all children gathering the results
            Dim partID, partTIME As String
            partID = "" : partTIME = ""
            Dim PID(), pTIM() As String
            ' Every child of responses is consumed and removed here, always taking the first
            ' remaining child until none are left.
            oChildElm2 = ResponseElm.FirstChild
            Do While ResponseElm.HasChildNodes
                PID = Split(oChildElm2.InnerText, ",")
                ' From a response element, the fourth comma field is taken when there are more
                ' than two fields; otherwise the first field is used. From "5,1,3,A;B;-;" that is
                ' "A;B;-;".
                If oChildElm2.Name = "response" Then
                    If PID.Length > 2 Then
                        partID = partID & PID(3)
                    Else
                        partID = partID & PID(0)
                    End If
                End If
                ' From a times element, the fourth field is the per-device time list, so
                ' "COM5,1,3,0;0;0;" contributes "0;0;0;".
                If oChildElm2.Name = "times" AndAlso PID.Length > 3 Then
                    partTIME = partTIME & PID(3)
                End If
                ResponseElm.RemoveChild(oChildElm2)
                oChildElm2 = ResponseElm.FirstChild()
            Loop
            ' Each group ends with ";", so the groups join into one list in device order. "A;B;-;"
            ' splits into four items, the last empty, making PID.Length one more than the number
            ' of entries.
            PID = Split(partID, ";")
            pTIM = Split(partTIME, ";")

            'Add participants
            'if PID.Length- the new ID's < 0 then add more participants
            For Y As Integer = 1 To PID.Length - 1 - ParticipantCount
                'get participant info
                oChildElm = oDoc.SelectSingleNode("session").SelectSingleNode("participantlist").SelectSingleNode("participants")
                oChildElm.SetAttribute("count", CInt(oChildElm.GetAttribute("count")) + 1)
                oElm = oDoc.CreateElement("participant")
                'get attributes
                oElm.SetAttribute("id", "ID" & UniqueCounter) 'next response
                oChildElm.AppendChild(oElm)
                UniqueIDList.Add("ID" & UniqueCounter)
                UniqueCounter = UniqueCounter + 1
                ParticipantCount = ParticipantCount + 1
            Next

            'store the responses for only the time during the poll, after the poll has ended is shady.
            For Y As Integer = 0 To UBound(PID) - 1
                If PID(Y) <> "" AndAlso PID(Y) <> "-" Then
                    oElm = oDoc.CreateElement("response")
                    ' Position Y is mapped to the Y-th id in UniqueIDList, relying on participants
                    ' having been listed in the same order as the devices.
                    oElm.SetAttribute("id", UniqueIDList(Y))
                    If Not pTIM Is Nothing Then
                        oElm.SetAttribute("time", pTIM(Y))
                    Else
                        oElm.SetAttribute("time", "0")
                    End If

                    'assign score
                    Select Case slideType
                        Case "Q" 'exclusive
                            ' For a Q slide, each digit of the answer is a slot in
                            ' SingleMultiValues. With slots 100, 0, 0 and 25, the answer "1"
                            ' scores 100 and "14" sums to 125. A digit above the array's upper
                            ' bound throws.
                            If IsNumeric(PID(Y)) Then
                                If PID(Y).Length > 1 Then
                                    SpeedPercentCalc = 0
                                    For X = 1 To PID(Y).Length
                                        SpeedPercentCalc = SpeedPercentCalc + SingleMultiValues(CInt(Mid(PID(Y), X, 1)))
                                    Next
                                Else
                                    SpeedPercentCalc = SingleMultiValues(CInt(PID(Y)))
                                End If
                            Else
                                SpeedPercentCalc = 0
                                'does not compute
                            End If
                        Case "H" 'roundtable
                            ' keywords holds the expected digit for each position, separated by
                            ' ";". With "2;1;3" and values 10, 20 and 30, the answer "213" scores
                            ' 60 and "231" scores 10.
                            Dim oValues() As String = Split(oSlideElm.SelectSingleNode("keywords").InnerText, ";")
                            'roundtable Speed
                            If IsNumeric(PID(Y)) Then
                                SpeedPercentCalc = 0
                                For X = 1 To PID(Y).Length
                                    If Mid(PID(Y), X, 1) = oValues(X - 1) Then
                                        SpeedPercentCalc = SpeedPercentCalc + SingleMultiValues(X - 1)
                                    End If
                                Next
                            Else
                                'does not compute
                                SpeedPercentCalc = 0
                            End If
                        Case "F" 'fitb
                            Dim oValues() As String = Split(oSlideElm.SelectSingleNode("keywords").InnerText, ";")
                            ' CheckKeywords decides whether the answer matches, which chooses slot
                            ' 0 or slot 1.
                            If CheckKeywords(oValues, PID(Y)) Then
                                SpeedPercentCalc = SingleMultiValues(0)
                            Else
                                SpeedPercentCalc = SingleMultiValues(1)
                            End If
                        Case "E" 'survey
                            SpeedPercentCalc = 0
                    End Select

                    ' Speed scaling applies only to a positive score answered at or after
                    ' StartTime. Parts is the time left from the answer to SlideEndedTime.
                    If SpeedScoring AndAlso StartTime <= CLng(pTIM(Y)) And SpeedPercentCalc > 0 Then
                        Parts = SlideEndedTime - CLng(pTIM(Y))
                        ' The score is scaled by Parts over CalcParticipantsScore only when that
                        ' value is positive and Parts is not larger; otherwise it drops to 0.
                        ' Math.Round rounds halves to even, so 2.5 becomes 2.
                        If CalcParticipantsScore > 0 And Parts <= CalcParticipantsScore Then
                            SpeedPercentCalc = System.Math.Round(Parts / CalcParticipantsScore * SpeedPercentCalc) 'round to the nearest downand give them full credit here
                        Else
                            SpeedPercentCalc = 0 '0%
                        End If
                    End If

                    ' The raw answer string is kept as the element text, with the computed points
                    ' in an attribute.
                    oElm.InnerText = PID(Y)
                    oElm.SetAttribute("points", SpeedPercentCalc)
                    ResponseElm.AppendChild(oElm)
                End If
            Next
        Next

        ' Saving overwrites the session file that was loaded at the start.
        oDoc.Save(Directory & "\TPSession.xml")

        If SessionMerge = False Then
            'Let's archive the 2006 application naming convention
            Backup2006Session(Directory, SessionName)
        End If

        oDoc = Nothing
        doc = Nothing
        ResponseElm = Nothing
        oChildElm = Nothing
        oSlideElm = Nothing
        oElm = Nothing
        UniqueIDList = Nothing
        AnswerList = Nothing

        Try
            ' Event raising on m_oFWatcher is turned back on at the very end, after the save; any
            ' exception from it is ignored.
            m_oFWatcher.EnableRaisingEvents = True
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the session file from the Sessions folder to the backup folder under a name marked "
    ''' 2006", numbering it if that name is taken. It then zips the session directory into a new
    ''' file marked " 2008" and deletes the original once the zip is written.
    ''' </summary>
    Public Function Backup2006Session(ByVal Directory As String, ByVal SessionName As String) As Boolean
        Dim PathName As String = m_oSettings.GetPath(Settings.TurningPointPaths.BackupSessions) & "\" & SessionName
        Dim sTempPathName, sOriginal As String
        Dim FileCount As Integer = 1
        ' Names without a dot, or that already contain "2006", are left as they are; otherwise "
        ' 2006" goes before the last dot, so "Quiz.tpz" becomes "Quiz 2006.tpz".
        If PathName.Contains(".") AndAlso Not PathName.Substring(PathName.LastIndexOf(".")) = "2006" AndAlso Not PathName.Contains("2006") Then
            PathName = PathName.Insert(PathName.LastIndexOf("."), " 2006")
        End If
        sOriginal = m_sMyDocs & "\Sessions\" & SessionName
        sTempPathName = PathName

        ' Each retry rebuilds from PathName, so numbers replace rather than stack: "Quiz
        ' 2006(1).tpz", then "Quiz 2006(2).tpz", until a free name is found.
        Do While IO.File.Exists(sTempPathName)
            sTempPathName = PathName
            sTempPathName = sTempPathName.Insert(sTempPathName.LastIndexOf("."), "(" & FileCount & ")")
            FileCount = FileCount + 1
        Loop
        Try
            ' Overwrite is off, and any copy failure returns False before the zip step runs.
            IO.File.Copy(sOriginal, sTempPathName, False)
        Catch
            'its most likely due to the backups path not existing.
            Return False
        End Try

        'zip up the session directory as the new session file
        Try
            Dim zip As New Chilkat.Zip()
            zip.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
            ' Files are taken directly from the session directory with recursion turned off, so
            ' subfolders are not added.
            zip.AppendFromDir = Directory
            zip.AppendFiles("*", False)
            ' The new zip takes the session file name with " 2008" before the extension, so
            ' "Quiz.tpz" in Sessions becomes "Quiz 2008.tpz".
            zip.FileName = sOriginal.Insert(sOriginal.LastIndexOf("."), " 2008")

            ' The original session file is deleted only when the zip was written successfully; any
            ' exception in this block is ignored.
            If zip.WriteZipAndClose() Then
                IO.File.Delete(sOriginal)
            End If
            zip = Nothing
        Catch
            'most likely because the user doesn't have a zip file
        End Try

    End Function

#End Region

End Module
End Namespace
