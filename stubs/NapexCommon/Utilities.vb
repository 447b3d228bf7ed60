' Stand-in for NapexCommon.Utilities, the maker's helper class (written from its callers in
' Armory): error text with inner exceptions, loose Boolean conversion, an empty XmlDocument.
' A class of Shared members, so both Utilities.X(...) and "Imports NapexCommon.Utilities" + X(...) work.

Public NotInheritable Class Utilities

    Private Sub New()
    End Sub

    ''' <summary>The exception's message followed by each inner exception's message.</summary>
    Public Shared Function getFullErrorMessage(ByVal ex As Exception) As String
        Dim parts As New List(Of String)
        Dim e As Exception = ex
        While e IsNot Nothing
            parts.Add(e.Message)
            e = e.InnerException
        End While
        Return String.Join(" --> ", parts)
    End Function

    ''' <summary>True for True, non-zero numbers, "True", "Yes", "Y", "T", "On", "1"; False otherwise (Nothing and DBNull too).</summary>
    Public Shared Function anythingToBoolean(ByVal value As Object) As Boolean
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return False
        If TypeOf value Is Boolean Then Return CBool(value)
        If TypeOf value Is String OrElse TypeOf value Is Char Then
            Dim s As String = value.ToString().Trim()
            Select Case s.ToUpperInvariant()
                Case "TRUE", "YES", "Y", "T", "ON"
                    Return True
                Case "FALSE", "NO", "N", "F", "OFF", ""
                    Return False
            End Select
            Dim d As Double
            If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d <> 0
            Return False
        End If
        If IsNumeric(value) Then Return CDbl(value) <> 0
        Return False
    End Function

    ''' <summary>A new, empty XmlDocument (no declaration): callers append the root element.</summary>
    Public Shared Function setupXMLDocument() As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument()
        doc.XmlResolver = Nothing
        Return doc
    End Function

End Class
