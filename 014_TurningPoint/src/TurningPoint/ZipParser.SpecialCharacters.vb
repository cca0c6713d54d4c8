' Two overloads of ReplaceSpecialCharacters decode HTML-style character references: one edits a
' PowerPoint shape's text in place through oShape.TextFrame.TextRange, and the other returns a
' decoded copy of a String. Both run the same sequence. First they decode &lt; and &gt;, then
' &amp; repeatedly, then a fixed table of named and numeric entities, and last a general pass that
' turns any remaining &#number; into ChrW of that number. Each step works on the output of the
' steps before it, so the order decides which entity an escaped sequence ends up as.
Namespace TurningPoint
Partial Public Class ZipParser

    ''' <summary>
    ''' Every step reads and edits oShape.TextFrame.TextRange directly, so each IndexOf check sees
    ''' the text as left by the previous Replace. The shape is expected to have a text frame, since
    ''' every step goes through oShape.TextFrame.
    ''' </summary>
    Private Sub ReplaceSpecialCharacters(ByVal oShape As Microsoft.Office.Interop.PowerPoint.Shape)
        ' These two are single Replace calls with no loop. The &lt; and &gt; loops further down
        ' catch any copies they leave and any that appear once &amp; is decoded.
        oShape.TextFrame.TextRange.Replace("&lt;", "<")
        oShape.TextFrame.TextRange.Replace("&gt;", ">")
        ' &amp; is decoded before the other named entities and repeated until none remain, so
        ' multiply escaped text unwinds fully. For example, "&amp;amp;lt;" becomes "&lt;" here and
        ' then "<" in the &lt; loop below. That is why &lt; and &gt; are handled again after the
        ' first two lines.
        While oShape.TextFrame.TextRange.Text.IndexOf("&amp;") > -1
            oShape.TextFrame.TextRange.Replace("&amp;", "&")
        End While
        ' Each loop follows one pattern: test the current Text with IndexOf, call Replace, then
        ' test again. The loop ends only when the entity no longer appears, however many matches a
        ' single Replace call changes.
        While oShape.TextFrame.TextRange.Text.IndexOf("&quot;") > -1
            oShape.TextFrame.TextRange.Replace("&quot;", Chr(34))
        End While
        ' &nbsp; becomes an ordinary space rather than ChrW(160), and &#160; further down is
        ' treated the same way.
        While oShape.TextFrame.TextRange.Text.IndexOf("&nbsp;") > -1
            oShape.TextFrame.TextRange.Replace("&nbsp;", " ")
        End While
        ' This second &lt; and &gt; pass handles text unwrapped by the &amp; loop and any copies
        ' the single calls above did not change.
        While oShape.TextFrame.TextRange.Text.IndexOf("&lt;") > -1
            oShape.TextFrame.TextRange.Replace("&lt;", "<")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&gt;") > -1
            oShape.TextFrame.TextRange.Replace("&gt;", ">")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&para;") > -1
            ' ChrW takes the values as Unicode code points, so the ChrW(182), ChrW(176),
            ' ChrW(247) and ChrW(162) results do not depend on the system ANSI code page, just as
            ' the literal characters used in other steps do not.
            oShape.TextFrame.TextRange.Replace("&para;", ChrW(182))
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&deg;") > -1
            oShape.TextFrame.TextRange.Replace("&deg;", ChrW(176))
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&divide;") > -1
            oShape.TextFrame.TextRange.Replace("&divide;", ChrW(247))
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&pi;") > -1
            oShape.TextFrame.TextRange.Replace("&pi;", "π")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&radic;") > -1
            oShape.TextFrame.TextRange.Replace("&radic;", "√")
        End While
        ' Numeric codes listed in this table are mapped to the literal given here. Once replaced
        ' they never reach the generic ChrW pass at the end, so &#9553; becomes the character on
        ' this line rather than ChrW(9553).
        While oShape.TextFrame.TextRange.Text.IndexOf("&#9553;") > -1
            oShape.TextFrame.TextRange.Replace("&#9553;", "৷")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&le;") > -1
            oShape.TextFrame.TextRange.Replace("&le;", "≤")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&ge;") > -1
            oShape.TextFrame.TextRange.Replace("&ge;", "≥")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&ne;") > -1
            oShape.TextFrame.TextRange.Replace("&ne;", "≠")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&cent;") > -1
            oShape.TextFrame.TextRange.Replace("&cent;", ChrW(162))
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&bull;") > -1
            oShape.TextFrame.TextRange.Replace("&bull;", "•")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#8804;") > -1
            oShape.TextFrame.TextRange.Replace("&#8804;", "≤")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&asymp;") > -1
            oShape.TextFrame.TextRange.Replace("&asymp;", "≈")
        End While
        ' &#160; is mapped to a plain space here, so the generic pass never turns it into
        ' ChrW(160).
        While oShape.TextFrame.TextRange.Text.IndexOf("&#160;") > -1
            oShape.TextFrame.TextRange.Replace("&#160;", " ")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#163;") > -1
            oShape.TextFrame.TextRange.Replace("&#163;", "£")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#165;") > -1
            oShape.TextFrame.TextRange.Replace("&#165;", "¥")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#176;") > -1
            oShape.TextFrame.TextRange.Replace("&#176;", "°")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#180;") > -1
            oShape.TextFrame.TextRange.Replace("&#180;", "´")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#181;") > -1
            oShape.TextFrame.TextRange.Replace("&#181;", "µ")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#191;") > -1
            oShape.TextFrame.TextRange.Replace("&#191;", "¿")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#196;") > -1
            oShape.TextFrame.TextRange.Replace("&#196;", "Ä")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#208;") > -1
            oShape.TextFrame.TextRange.Replace("&#208;", "Ð")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#209;") > -1
            oShape.TextFrame.TextRange.Replace("&#209;", "Ñ")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#220;") > -1
            oShape.TextFrame.TextRange.Replace("&#220;", "Ü")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#241;") > -1
            oShape.TextFrame.TextRange.Replace("&#241;", "ñ")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#8211;") > -1
            oShape.TextFrame.TextRange.Replace("&#8211;", "–")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&#8217;") > -1
            oShape.TextFrame.TextRange.Replace("&#8217;", "’")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&permil;") > -1
            oShape.TextFrame.TextRange.Replace("&permil;", "‰")
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&cap;") > -1
            oShape.TextFrame.TextRange.Replace("&cap;", "∩")
        End While
        ' The quote entities use Find with After 0 and MatchCase set to msoTrue, which returns the
        ' first exact-case match in the range, and Replace is then called on that smaller range.
        ' Both double-quote entities become a straight Chr(34), &lsquo; becomes a backtick and
        ' &rsquo; becomes a straight apostrophe.
        While oShape.TextFrame.TextRange.Text.IndexOf("&ldquo;") > -1
            With oShape.TextFrame.TextRange.Find("&ldquo;", 0, Microsoft.Office.Core.MsoTriState.msoTrue)
                .Replace("&ldquo;", Chr(34))
            End With
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&rdquo;") > -1
            With oShape.TextFrame.TextRange.Find("&rdquo;", 0, Microsoft.Office.Core.MsoTriState.msoTrue)
                .Replace("&rdquo;", Chr(34))
            End With
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&lsquo;") > -1
            With oShape.TextFrame.TextRange.Find("&lsquo;", 0, Microsoft.Office.Core.MsoTriState.msoTrue)
                .Replace("&lsquo;", "`")
            End With
        End While
        While oShape.TextFrame.TextRange.Text.IndexOf("&rsquo;") > -1
            With oShape.TextFrame.TextRange.Find("&rsquo;", 0, Microsoft.Office.Core.MsoTriState.msoTrue)
                .Replace("&rsquo;", "'")
            End With
        End While
        ' Any numeric code still left after the named table is read as a decimal UTF-16 code unit.
        ' Example: in "a&#233;b", "&#" is at 1 and ";" is at 6, so oCodeLength is 5, oCode is
        ' "233", and the 6-character "&#233;" becomes ChrW(233). A "&#" with no later ";" or with
        ' a code that is not a number is left as it is, and a code above 65535 makes ChrW
        ' throw. The decoded text is scanned again, so "&#38;#65;" ends as "A".
        Dim oStart As Integer = oShape.TextFrame.TextRange.Text.IndexOf("&#")
        ' After a decode, the scan restarts from index 0 because the shorter replacement shifts
        ' every later position. When a code is rejected, the scan moves on from oStart + 1 so the
        ' same "&#" is not examined again on the next pass.
        While oStart > -1
            Dim oCodeLength As Integer = oShape.TextFrame.TextRange.Text.IndexOf(";", oStart) - oStart
            ' oCodeLength is negative when no ";" follows and 2 for an empty "&#;". Both cases
            ' give an empty oCode, which IsNumeric rejects. A hex form such as "&#x41;" gives
            ' "x41", which is not numeric, so it stays in the text.
            Dim oCode As String = If(oCodeLength > 0, oShape.TextFrame.TextRange.Text.Substring(oStart + 2, oCodeLength - 2), "")
            If IsNumeric(oCode) Then
                ' oCodeLength + 1 covers the whole reference including its ";", and that exact
                ' string is what Replace looks for.
                oShape.TextFrame.TextRange.Replace(oShape.TextFrame.TextRange.Text.Substring(oStart, oCodeLength + 1), ChrW(CInt(oCode)))
                oStart = oShape.TextFrame.TextRange.Text.IndexOf("&#")
            Else
                oStart = oShape.TextFrame.TextRange.Text.IndexOf("&#", oStart + 1)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Applies the same steps to a plain string and returns the result. String.Replace changes
    ''' every copy in one call, and no replacement after the &amp;amp; step adds an "&amp;". So in
    ''' practice only the &amp;amp; loop can need more than one pass, for input such as
    ''' "&amp;amp;amp;".
    ''' </summary>
    Private Function ReplaceSpecialCharacters(ByVal oText As String) As String
        ' String.Replace swaps every copy, so these two lines decode all &lt; and &gt; already
        ' present. The later loops exist for copies uncovered by &amp; decoding.
        oText = oText.Replace("&lt;", "<")
        oText = oText.Replace("&gt;", ">")
        ' Decoding &amp; first means an escaped entity such as "&amp;pi;" turns into "&pi;" and is
        ' then decoded by its own loop below.
        While oText.IndexOf("&amp;") > -1
            oText = oText.Replace("&amp;", "&")
        End While
        While oText.IndexOf("&quot;") > -1
            oText = oText.Replace("&quot;", Chr(34))
        End While
        While oText.IndexOf("&nbsp;") > -1
            oText = oText.Replace("&nbsp;", " ")
        End While
        ' This is still needed after the first line because &amp; decoding can expose new matches.
        ' "&amp;gt;" is "&gt;" after the &amp; loop, and only these loops turn it into ">".
        While oText.IndexOf("&lt;") > -1
            oText = oText.Replace("&lt;", "<")
        End While
        While oText.IndexOf("&gt;") > -1
            oText = oText.Replace("&gt;", ">")
        End While
        While oText.IndexOf("&para;") > -1
            oText = oText.Replace("&para;", ChrW(182))
        End While
        While oText.IndexOf("&deg;") > -1
            oText = oText.Replace("&deg;", ChrW(176))
        End While
        While oText.IndexOf("&divide;") > -1
            oText = oText.Replace("&divide;", ChrW(247))
        End While
        While oText.IndexOf("&pi;") > -1
            oText = oText.Replace("&pi;", "π")
        End While
        While oText.IndexOf("&radic;") > -1
            oText = oText.Replace("&radic;", "√")
        End While
        ' As in the shape overload, table entries for numeric codes take precedence over the
        ' generic pass, because they are removed from the text before that pass runs.
        While oText.IndexOf("&#9553;") > -1
            oText = oText.Replace("&#9553;", "৷")
        End While
        While oText.IndexOf("&le;") > -1
            oText = oText.Replace("&le;", "≤")
        End While
        While oText.IndexOf("&ge;") > -1
            oText = oText.Replace("&ge;", "≥")
        End While
        While oText.IndexOf("&ne;") > -1
            oText = oText.Replace("&ne;", "≠")
        End While
        While oText.IndexOf("&cent;") > -1
            oText = oText.Replace("&cent;", ChrW(162))
        End While
        While oText.IndexOf("&bull;") > -1
            oText = oText.Replace("&bull;", "•")
        End While
        While oText.IndexOf("&#8804;") > -1
            oText = oText.Replace("&#8804;", "≤")
        End While
        While oText.IndexOf("&asymp;") > -1
            oText = oText.Replace("&asymp;", "≈")
        End While
        While oText.IndexOf("&#160;") > -1
            oText = oText.Replace("&#160;", " ")
        End While
        While oText.IndexOf("&#163;") > -1
            oText = oText.Replace("&#163;", "£")
        End While
        While oText.IndexOf("&#165;") > -1
            oText = oText.Replace("&#165;", "¥")
        End While
        While oText.IndexOf("&#176;") > -1
            oText = oText.Replace("&#176;", "°")
        End While
        While oText.IndexOf("&#180;") > -1
            oText = oText.Replace("&#180;", "´")
        End While
        While oText.IndexOf("&#181;") > -1
            oText = oText.Replace("&#181;", "µ")
        End While
        While oText.IndexOf("&#191;") > -1
            oText = oText.Replace("&#191;", "¿")
        End While
        While oText.IndexOf("&#196;") > -1
            oText = oText.Replace("&#196;", "Ä")
        End While
        While oText.IndexOf("&#208;") > -1
            oText = oText.Replace("&#208;", "Ð")
        End While
        While oText.IndexOf("&#209;") > -1
            oText = oText.Replace("&#209;", "Ñ")
        End While
        While oText.IndexOf("&#220;") > -1
            oText = oText.Replace("&#220;", "Ü")
        End While
        While oText.IndexOf("&#241;") > -1
            oText = oText.Replace("&#241;", "ñ")
        End While
        While oText.IndexOf("&#8211;") > -1
            oText = oText.Replace("&#8211;", "–")
        End While
        While oText.IndexOf("&#8217;") > -1
            oText = oText.Replace("&#8217;", "’")
        End While
        ' The quote entities use plain String.Replace here, but they map to the same characters as
        ' the Find-based steps in the shape overload: a straight double quote, a backtick and a
        ' straight apostrophe.
        While oText.IndexOf("&ldquo;") > -1
            oText = oText.Replace("&ldquo;", Chr(34))
        End While
        While oText.IndexOf("&rdquo;") > -1
            oText = oText.Replace("&rdquo;", Chr(34))
        End While
        While oText.IndexOf("&lsquo;") > -1
            oText = oText.Replace("&lsquo;", "`")
        End While
        While oText.IndexOf("&rsquo;") > -1
            oText = oText.Replace("&rsquo;", "'")
        End While
        ' &permil; and &cap; run after the quote entities here but before them in the shape
        ' overload. Their replacements contain no "&" and cannot form a quote entity, so either
        ' order gives the same text.
        While oText.IndexOf("&permil;") > -1
            oText = oText.Replace("&permil;", "‰")
        End While
        While oText.IndexOf("&cap;") > -1
            oText = oText.Replace("&cap;", "∩")
        End While
        ' This is the same numeric pass as the shape overload, with the same limits. "&#" must be
        ' followed by decimal digits and a ";". Replace then swaps every copy of that exact code
        ' at once, for example each "&#233;" in the text.
        Dim oStart As Integer = oText.IndexOf("&#")
        While oStart > -1
            Dim oCodeLength As Integer = oText.IndexOf(";", oStart) - oStart
            Dim oCode As String = If(oCodeLength > 0, oText.Substring(oStart + 2, oCodeLength - 2), "")
            If IsNumeric(oCode) Then
                oText = oText.Replace(oText.Substring(oStart, oCodeLength + 1), ChrW(CInt(oCode)))
                oStart = oText.IndexOf("&#")
            Else
                ' Example: in "&#x41; &#65;", the "&#" at 0 gives "x41" and is skipped. The search
                ' resumes from 1 and finds "&#" at 7, where oCodeLength is 4 and oCode is "65",
                ' giving "&#x41; A". The restart from 0 rejects "x41" again and then finds no
                ' further "&#".
                oStart = oText.IndexOf("&#", oStart + 1)
            End If
        End While
        ' Named entities outside the table, such as "&eacute;", come back unchanged, as do "&#"
        ' sequences that fail the numeric test.
        Return oText
    End Function

End Class
End Namespace
