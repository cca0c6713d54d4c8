Namespace TurningPoint.TPSessionLibrary
#Region "Common functions"

    ''' <summary>
    ''' Common subs/functions used throughout the framework
    '''  Note: For internal purposes only - do not use in end-user code.
    ''' </summary>
    Friend Module Common
        '-- 03.14.05 : Field list and field text for standard participant headers
        Public FieldName() As String = {"", "firstname", "lastname", "weight", _
                                                "address1", "address2", "city", "stateprovince", _
                                                "zippostalcode", "country", "phone", "mobile", "fax", _
                                                "company", "title", "email", "department", "studentid", "initialpoints", "userdata", "deviceid", "id", "additionaldevices"}

        ''' <summary>
        ''' FieldText runs parallel to FieldName, and both are indexed by TPStandardHeaders. A new
        ''' field must go at the same position in both arrays and in the enum. Index 0 is a blank
        ''' placeholder that the lookups skip.
        ''' </summary>
        Public FieldText() As String = {"", "First Name", "Last Name", "Voting Weight", _
                                            "Address 1", "Address 2", "City", "State/Province", _
                                            "Zip/Postal Code", "Country", "Phone", "Mobile", "Fax", _
                                            "Company", "Title", "Email", "Department", "Student ID", "Initial Points", "User ID", "Device ID", "Student ID", "Additional Devices"}

        ''' <summary>
        ''' "0042" gives "42", "00ab" gives "AB" and "000" stays "000". Nothing gives Nothing, and
        ''' "" gives "".
        ''' </summary>
        Public Function LTrimZeros(ByVal CurString As String) As String
            'if nothing passed in, return nothing
            If CurString Is Nothing Then Return Nothing

            'No leading zero-stripping if in exp format, e.g. 1.0893989734E-17 or all
            'characters are 0 (do not strip last zero).
            If IsNumeric(CurString) AndAlso CurString.IndexOf("e", StringComparison.OrdinalIgnoreCase) = -1 _
               AndAlso Replace(CurString, "0", "") = "" Then
                ' An all-zero string is returned whole, so a device id made of zeros never becomes
                ' empty.
                Return CurString.ToUpper
            End If

            'There is a non-zero digit somewhere, loop to it as we strip 0's from the left end.
            For myIndex As Integer = 0 To (CurString.Length - 1)
                If CurString.Substring(myIndex, 1) <> "0" Then
                    ' return lowest number representation in upper-case.
                    Return CurString.Substring(myIndex).ToUpper
                End If
            Next
            ' Only an empty string gets here, because any other input either holds a non-zero
            ' character or is all zeros.
            Return ""
        End Function

        '-- 03.14.05 : Append an attribute to an XML node
        Public Sub AppendAttribute(ByVal oNode As System.Xml.XmlNode, ByVal Name As String, ByVal Value As String)
            Dim oAttr As System.Xml.XmlAttribute
            oAttr = oNode.OwnerDocument.CreateAttribute(Name)
            oAttr.Value = Value
            oNode.Attributes.Append(oAttr)
        End Sub

        '-- 03.14.05 : Converts a string to a double
        Public Function GetDouble(ByVal sValue As String) As Double
            Try
                ' Val reads the leading number with "." as the separator in every culture, e.g.
                ' "12.5abc" gives 12.5 and "abc" gives 0.
                Return Val(sValue)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        '-- 03.14.05 : Converts a string to a boolean
        Public Function [GetBool](ByVal sValue As String) As Boolean
            Try
                ' CBool takes "True" or "False" in any case, and numeric text where non-zero is
                ' True. Failure returns Nothing, which as a Boolean is False.
                Return CBool(sValue)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        '-- 03.14.05 : Returns an attribute value from an XML node given the supplied name
        Public Function GetAttribute(ByVal oNode As System.Xml.XmlNode, ByVal Name As String) As String
            Try
                Return oNode.Attributes(Name).Value()
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function ShowGUID(ByVal oGUID As System.Guid) As String
            Return oGUID.ToString.Replace("-", "").ToUpper
        End Function

        Public Function GetAttrValue(ByVal oNode As System.Xml.XmlAttribute) As String
            If oNode Is Nothing Then Return Nothing

            Return oNode.Value
        End Function

        Public Function ReadBoolean(ByVal sValue As String) As Boolean
            ' Nothing here is False, so only "true" (any case, surrounding spaces ignored) gives
            ' True.
            If sValue Is Nothing Then Return Nothing
            If UCase(sValue.Trim) = "TRUE" Then Return True
            Return False
        End Function

        '-- 03.14.05 : Return the display name of a standard field
        Public Function GetFieldText(ByVal iField As TPStandardHeaders) As String
            ' No bounds check is made, so a value past the end of the arrays throws
            ' IndexOutOfRangeException.
            Return FieldText(iField)
        End Function

        '-- 03.14.05 : Return the storage name of a standard field
        Public Function GetFieldName(ByVal iField As TPStandardHeaders) As String
            Return FieldName(iField)
        End Function

        '-- 03.14.05 : Lookup a standard field based on its name
        Public Function LookupFieldName(ByVal sField As String) As TPStandardHeaders
            ' Starts at 1 so the blank entry never matches, and an unknown name maps to Custom.
            For I As Integer = 1 To UBound(FieldName)
                If FieldName(I) = sField Then Return CType(I, TPStandardHeaders)
            Next
            Return TPStandardHeaders.Custom
        End Function

        '-- 03.14.05 : Lookup a standard field based on its display text
        Public Function LookupFieldText(ByVal sField As String) As TPStandardHeaders
            For I As Integer = 1 To UBound(FieldText)
                ' "Student ID" appears twice, so this returns the studentid header and never the
                ' id one.
                If FieldText(I) = sField Then Return CType(I, TPStandardHeaders)
            Next
            Return TPStandardHeaders.Custom
        End Function

    End Module

#End Region
End Namespace
