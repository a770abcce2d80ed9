Imports System.Xml

''' <summary>
''' Sets sConnectionString from the entry ConnectionString of Parameters.XML beside the program.
''' </summary>
Public Class DB_Connection
    Public Sub New()
        Dim xmldoc As New XmlDocument
        xmldoc.Load(Application.StartupPath & "\Parameters.XML")
        sConnectionString = xmldoc.SelectSingleNode("/Configuration/ConnectionString").InnerText
    End Sub
End Class
