' Stand-in for the AMS.Profile library (not served by NuGet): only what the page calls.
' Reads entries from an XML file laid out as <profile><section name="..."><entry name="...">value</entry></section></profile>.
Imports System.Xml

Namespace AMS.Profile
    Public Class Xml
        Private FileName As String
        Private Doc As XmlDocument

        'The XML file; setting it loads the file
        Public Property Name As String
            Get
                Return FileName
            End Get
            Set(ByVal value As String)
                FileName = value
                Doc = New XmlDocument
                Doc.Load(value)
            End Set
        End Property

        'The entry's text, or Nothing when the file has no such section or entry
        Public Function GetValue(ByVal Section As String, ByVal Entry As String) As String
            For Each Node As XmlElement In Doc.DocumentElement.SelectNodes("section/entry")
                If Node.GetAttribute("name") = Entry AndAlso CType(Node.ParentNode, XmlElement).GetAttribute("name") = Section Then
                    Return Node.InnerText
                End If
            Next
            Return Nothing
        End Function
    End Class
End Namespace
