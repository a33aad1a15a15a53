''' <summary>
''' Helpers for reading typed settings from XML text and for escaping the five reserved XML
''' characters.
''' </summary>
Public Module XML

    ''' <summary>Retrieves the System.TypeCode value of the specified PropertyInfo object.</summary>
    ''' <param name="pi">The PropertyInfo object to check.</param>
    Public Function GetPropertyTypeCode(pi As Reflection.PropertyInfo) As TypeCode
        '' The TypeCode of the PropertyInfo object.
        Dim _return As TypeCode = TypeCode.Empty

        ' Matches exact types only, so enums, Nullable types and derived classes all fall through
        ' to TypeCode.Empty.
        Select Case pi.PropertyType
            Case GetType(Boolean)
                _return = TypeCode.Boolean
            Case GetType(Byte)
                _return = TypeCode.Byte
            Case GetType(Char)
                _return = TypeCode.Char
            Case GetType(Date)
                _return = TypeCode.DateTime
            Case GetType(DBNull)
                _return = TypeCode.DBNull
            Case GetType(Decimal)
                _return = TypeCode.Decimal
            Case GetType(Double)
                _return = TypeCode.Double
            Case GetType(Int16)
                _return = TypeCode.Int16
            Case GetType(Int32)
                _return = TypeCode.Int32
            Case GetType(Int64)
                _return = TypeCode.Int64
            Case GetType(Object)
                _return = TypeCode.Object
            Case GetType(SByte)
                _return = TypeCode.SByte
            Case GetType(Single)
                _return = TypeCode.Single
            Case GetType(String)
                _return = TypeCode.String
            Case GetType(UInt16)
                _return = TypeCode.UInt16
            Case GetType(UInt32)
                _return = TypeCode.UInt32
            Case GetType(UInt64)
                _return = TypeCode.UInt64
        End Select

        Return _return

    End Function

    ''' <summary>Creates an object from a String datum based on a PropertyInfo object.</summary>
    ''' <param name="pi">The PropertyInfo object to use to determine the value.</param>
    ''' <param name="ptxt">The value to convert.</param>
    Public Function GetValue(ByVal pi As Reflection.PropertyInfo, ByVal ptxt As String) As Object
        '' The TypeCode of the PropertyInfo object.
        Dim typy As TypeCode = GetPropertyTypeCode(pi)

        '' If the PropertyInfo object's type is unknown, return Nothing.
        If typy = TypeCode.Empty Then
            ' Unsupported property types yield Nothing instead of raising an exception.
            Return Nothing
        End If

        ' Parsing uses the current culture and throws on text that does not fit the type, such as
        ' "abc" for an Int32 property.
        Return Convert.ChangeType(ptxt, typy)

    End Function

    ''' <summary>Converts restricted xml characters into escaped equivalents.</summary>
    ''' <param name="value">The value to escape.</param>
    Public Function GetEscapedXMLText(ByVal value As String) As String

        ' Nothing passes through unchanged.
        If Not IsNothing(value) Then
            ' Ampersand must be first
            value = value.Replace("&", "&amp;")
            ' Because & is already replaced, "<" becomes "&lt;" rather than the double-escaped
            ' "&amp;lt;".
            value = value.Replace("""", "&quot;")
            value = value.Replace("'", "&apos;")
            value = value.Replace("<", "&lt;")
            value = value.Replace(">", "&gt;")
        End If

        Return value

    End Function

    ''' <summary>Converts escaped strings into unescaped strings.</summary>
    ''' <param name="value">The value to unescape.</param>
    Public Function GetUnEscapedXMLText(ByVal value As String) As String

        If Not IsNothing(value) Then
            ' Decoding &amp; last keeps "&amp;lt;" as the literal text "&lt;" instead of turning
            ' it into "<".
            value = value.Replace("&quot;", """")
            value = value.Replace("&apos;", "'")
            value = value.Replace("&lt;", "<")
            value = value.Replace("&gt;", ">")
            ' Ampersand must be last
            value = value.Replace("&amp;", "&")
        End If

        Return value

    End Function


End Module
