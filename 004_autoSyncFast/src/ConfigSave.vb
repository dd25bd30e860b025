' Loads settings kept as XML files in the folder of the running assembly. readUserData fills the
' shared gdata user fields from a dataset read with its schema, and the three list readers flatten
' a whole file into the text contents of its nodes, in document order. The list readers share one
' reader field, each opening and closing it within the same call, and testFile gates every read so
' a missing file gives empty or default results instead of an exception.
Imports System.Data.SqlClient
Imports System.Reflection
Public Class ConfigSave
    Private xmlr As Xml.XmlTextReader
    ''' <summary>
    ''' Folder of the executing assembly; the constructor appends the trailing backslash that every
    ''' file name below is simply concatenated onto.
    ''' </summary>
    Private pfad As String = System.IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly.Location)
    Public Sub New()
        pfad += "\"
    End Sub
    Public Sub readUserData()
        Dim ds As New Data.DataSet
        Dim s As String() = New String(2) {}
        ' Defaults are set first, so every early exit and the Catch leave an empty user with
        ' newUser True.
        gdata.user = ""
        gdata.password = ""
        gdata.newUser = True

        If testFile("userdat.xml") = False Then
            s(0) = ""
            s(1) = ""
            gdata.newUser = True
            Exit Sub
        End If
        If testFile("userdat.xsd") = False Then
            s(0) = ""
            s(1) = ""
            gdata.newUser = True
            Exit Sub
        End If
        Try
            ds.ReadXmlSchema(pfad & "userdat.xsd")
            ds.ReadXml(pfad & "userdat.xml")
            s(0) = ds.Tables(0).Rows(0)("user").ToString
            ' The first two characters of the stored password are dropped; a shorter value makes
            ' Substring throw, which the Catch turns back into the defaults, and exactly two
            ' characters give an empty string and so a new user.
            s(1) = ds.Tables(0).Rows(0)("password").ToString.Substring(2)
            If s(0) = "" Or s(1) = "" Then
                gdata.newUser = True
                Exit Sub
            Else
                gdata.user = s(0)
                gdata.password = s(1)
                gdata.newUser = False
            End If
        Catch ex As Exception
            gdata.user = ""
            gdata.password = ""
            gdata.newUser = True
        End Try
    End Sub
    Public Function readFromStadtXML() As ArrayList
        Dim al As New ArrayList
        Try
            If testFile("stadt.xml") = True Then
                xmlr = New Xml.XmlTextReader(pfad & "stadt.xml")
                xmlr.XmlResolver = Nothing
                While xmlr.Read
                    Select Case xmlr.NodeType
                        Case Xml.XmlNodeType.Text
                            ' Only text node values are kept and element names are ignored, so
                            ' elements a and b holding x and y give the list x, y; after an error
                            ' the items read so far are still returned.
                            al.Add(xmlr.Value)
                    End Select
                End While
                xmlr.Close()
            End If
        Catch ex As Exception
            If xmlr IsNot Nothing Then xmlr.Close()
        End Try
        Return al
    End Function
    Public Function readFromSchneeXML() As ArrayList
        Dim al As New ArrayList
        Try
            If testFile("snow.xml") = True Then
                xmlr = New Xml.XmlTextReader(pfad & "snow.xml")
                xmlr.XmlResolver = Nothing
                While xmlr.Read
                    Select Case xmlr.NodeType
                        Case Xml.XmlNodeType.Text
                            al.Add(xmlr.Value)
                    End Select
                End While
                xmlr.Close()
            End If
        Catch ex As Exception
            If xmlr IsNot Nothing Then xmlr.Close()
            MsgBox("Fehler beim Lesen von SchneeXML")

        End Try
        Return al
    End Function
    Private Function testFile(ByVal file As String) As Boolean
        Dim fi As New System.IO.FileInfo(pfad & file)
        Return fi.Exists
    End Function
    Public Function readFromConfigXML() As ArrayList
        Dim al As New ArrayList
        Try
            If testFile("config.xml") = True Then
                xmlr = New Xml.XmlTextReader(pfad & "config.xml")
                xmlr.XmlResolver = Nothing
                While xmlr.Read
                    Select Case xmlr.NodeType
                        Case Xml.XmlNodeType.Text
                            al.Add(xmlr.Value)
                    End Select
                End While
                xmlr.Close()
            End If
        Catch
            If xmlr IsNot Nothing Then xmlr.Close()
        End Try
        Return al
    End Function
End Class
