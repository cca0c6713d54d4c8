Namespace TurningPoint.LMS.Common

  ''' <summary>
  '''   The purpose of this class is to collect language keys into a easily accessible location.  Adding language keys here
  '''   would be redudant and as such should not be performed.  This class is meant to be used solely for looking up values based on keys. For example,
  '''   if the key "x" has the value "Hello World" the method getMessage("x") would return "Hello World".
  ''' </summary>
    Public Class Messages

        ''' <summary>
        ''' Looks up the language key in the display text table.  Otherwise, the normal key is returned.
        ''' The point of this class is to allow easy modification of a problem area.  Instead of modifying several differnt lines of code,
        ''' they are all located in one area (here!).
        ''' </summary>
        ''' <param name="key">A string representing the language lookup key</param>
        ''' <param name="param1">Allows for a value to test in place of {1}</param>
        Public Shared Function getMessage(ByVal key As String, Optional ByVal param1 As String = Nothing, Optional ByVal param2 As String = Nothing, Optional ByVal param3 As String = Nothing) As String
            ' A missing key returns the key itself, so an unregistered key appears as raw text
            ' rather than raising an error.
            Dim retStr As String = DISPLAYTEXT(key)
            If retStr Is Nothing Then
                Return key
            Else
                ' Placeholders are 1-based. An omitted parameter is Nothing, which String.Replace
                ' treats as removal, so "{2}" with no param2 simply disappears.
                retStr = retStr.Replace("{1}", param1).Replace("{2}", param2).Replace("{3}", param3)
            End If
            Return retStr
        End Function


    End Class
End Namespace
