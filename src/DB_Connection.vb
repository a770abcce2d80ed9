Imports System.Xml

''' <summary>
''' Sets sConnectionString, and the password and key of users.xml (sUserPasswort, sUserSchluessel),
''' from the entries of Parameters.XML beside the program.
''' </summary>
Public Class DB_Connection
    Public Sub New()
        Dim xmldoc As New XmlDocument
        xmldoc.Load(Application.StartupPath & "\Parameters.XML")
        sConnectionString = xmldoc.SelectSingleNode("/Configuration/ConnectionString").InnerText
        sUserPasswort = xmldoc.SelectSingleNode("/Configuration/UserPasswort").InnerText
        sUserSchluessel = xmldoc.SelectSingleNode("/Configuration/UserSchluessel").InnerText
    End Sub
End Class
