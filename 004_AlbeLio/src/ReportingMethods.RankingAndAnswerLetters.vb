Imports System.Xml
Imports AlbeLio.TPReportsOther

Partial Public Module ReportingMethods

    ''' <summary>
    ''' Reads the session's ranking groups (session/ranking/group with xtitle, ytitle, ztitle and
    ''' items/item x, y, z) into Ranks. Ranks, AxisTitles, RankItems and AxisInfo are used from
    ''' index 1, so UBound(Ranks) is the number of rankings. False when the session cannot be read.
    ''' </summary>
    Public Function GetRankingInfo(ByVal Path As String, ByRef Ranks() As RankingInfo) As Boolean
        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing
        Try
            xmlDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            Return False
        End Try

        Dim xRanking As XmlNode = xmlDoc.DocumentElement.SelectSingleNode("ranking")
        Dim xGroups As XmlNodeList = If(xRanking Is Nothing, Nothing, xRanking.SelectNodes("group"))
        ReDim Ranks(If(xGroups Is Nothing, 0, xGroups.Count))
        If xGroups Is Nothing Then Return True

        Dim i As Integer = 0
        For Each xGroup As XmlElement In xGroups
            i += 1
            With Ranks(i)
                .RankID = xGroup.GetAttribute("id")
                .AxisScale = Val(xGroup.GetAttribute("scale"))
                ReDim .AxisTitles(3)
                .AxisTitles(1) = NodeText(xGroup, "xtitle")
                .AxisTitles(2) = NodeText(xGroup, "ytitle")
                .AxisTitles(3) = NodeText(xGroup, "ztitle")
                Dim xItems As XmlNodeList = xGroup.SelectNodes("items/item")
                .RankItemsCount = xItems.Count
                ReDim .RankItems(xItems.Count)
                Dim j As Integer = 0
                For Each xItem As XmlElement In xItems
                    j += 1
                    .RankItems(j).Title = xItem.InnerText
                    ReDim .RankItems(j).AxisInfo(3)
                    .RankItems(j).AxisInfo(1) = Val(xItem.GetAttribute("x"))
                    .RankItems(j).AxisInfo(2) = Val(xItem.GetAttribute("y"))
                    .RankItems(j).AxisInfo(3) = Val(xItem.GetAttribute("z"))
                Next
                .Used = True
            End With
        Next
        Return True
    End Function

    Private Function NodeText(ByVal Parent As XmlElement, ByVal Name As String) As String
        Dim xNode As XmlNode = Parent.SelectSingleNode(Name)
        Return If(xNode Is Nothing, "", xNode.InnerText)
    End Function

    ''' <summary>
    ''' Turns the choice numbers in a response string into answer letters, leaving separators and
    ''' the " c"/" i" marks as they are. One-based questions: 1 is A, 10 (or a 0 key) is J.
    ''' Zero-based questions: the raw key 0 is A. Letters already in the string stay, so applying
    ''' it twice changes nothing.
    ''' </summary>
    Public Function ReturnAlphabeticResponses(ByVal Responses As String, ByVal ZeroBased As Boolean) As String
        Return Text.RegularExpressions.Regex.Replace(Responses, "\d+",
            Function(m As Text.RegularExpressions.Match) As String
                Dim iChoice As Integer = CInt(m.Value)
                Dim iLetter As Integer
                If ZeroBased Then
                    iLetter = iChoice
                Else
                    iLetter = If(iChoice = 0, 9, iChoice - 1)
                End If
                If iLetter >= 0 AndAlso iLetter < ANSWERLETTERS.Length Then
                    Return ANSWERLETTERS.Substring(iLetter, 1)
                End If
                Return m.Value
            End Function)
    End Function

End Module
