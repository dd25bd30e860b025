''' <summary>
''' Stores the program's settings as XML files in the folder of the running assembly and reads them
''' back. The user name and a prefixed password go through a DataSet that is saved together with its
''' schema. readUserData reports its result by setting gData.user, gData.password and gData.newUser
''' instead of returning a value. The city list, snow list, config path list and the single AutoSync
''' value are written with XmlTextWriter and read back by collecting text node values. The fields
''' xmls and xmlr hold the current writer and reader, so only one file is open at a time, and read
''' or write errors are shown in a message box instead of being thrown.
''' </summary>
Public Class ConfigSave

    Dim xmls As System.Xml.XmlTextWriter
    Dim xmlr As System.Xml.XmlTextReader
    Dim pfad As String

    Sub New()
        ' Every file name below is appended to this folder, so the backslash added next is needed
        ' to build paths such as pfad + "config.xml".
        pfad = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        pfad += "\"
    End Sub
    Public Function writeUserData(ByVal user As String, ByVal password As String) As Boolean
        Dim tab As New DataTable
        Dim salt As New Random
        Dim daten As DataSet
        Dim zeile As DataRow
        ' The password goes through helper.MD5 before the random prefix is added.
        password = helper.MD5(password)
        Try
            tab.TableName = "UserData"
            tab.Columns.Add("user", Type.GetType("System.String"))
            tab.Columns.Add("password", Type.GetType("System.String"))
            zeile = tab.NewRow
            zeile("user") = user
            ' Next(10, 99) returns 10 to 98, which is always two digits, so readUserData can
            ' remove it with Substring(2). For example, prefix 47 stores "47" followed by the
            ' hash, and reading it returns the hash alone.
            zeile("password") = salt.Next(10, 99).ToString + password
            tab.Rows.Add(zeile)
            daten = New DataSet
            daten.DataSetName = "SysConf"
            tab.AcceptChanges()
            daten.Tables.Add(tab)
            daten.AcceptChanges()
            daten.WriteXml(pfad + "userdat.xml")
            ' The schema is written next to the data because readUserData needs both files and
            ' loads the schema first.
            daten.WriteXmlSchema(pfad + "userdat.xsd")

        Catch ex As Exception
            MsgBox("Fehler beim Schreiben der User-Daten", MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function
    Public Sub readUserData()
        Dim daten As New DataSet
        Dim frage(2) As String
        gData.user = ""
        gData.password = ""
        ' If either file is missing there is no stored user, so user and password stay empty and
        ' newUser is set.
        If Not testFile("userdat.xml") Then
            frage(0) = ""
            frage(1) = ""
            gData.newUser = True
            Exit Sub
        End If
        If Not testFile("userdat.xsd") Then
            frage(0) = ""
            frage(1) = ""
            gData.newUser = True
            Exit Sub
        End If
        Try
            ' The schema is loaded before the data so that the table columns take their types from
            ' the xsd.
            daten.ReadXmlSchema(pfad + "userdat.xsd")
            daten.ReadXml(pfad + "userdat.xml")
            frage(0) = daten.Tables(0).Rows(0)("user").ToString
            ' This removes the two-digit prefix. A stored value shorter than two characters, or a
            ' table with no rows, throws and ends in the Catch.
            frage(1) = daten.Tables(0).Rows(0)("password").ToString.Substring(2)
            ' An empty name or password counts as a new user, and gData.user and gData.password
            ' keep the empty values set at the start.
            If (frage(0) = "") Or (frage(1) = "") Then
                gData.newUser = True
            Else
                gData.user = frage(0)
                gData.password = frage(1)
                gData.newUser = False
            End If
        Catch ex As Exception
            gData.user = ""
            gData.password = ""
            gData.newUser = True
            MsgBox("Fehler beim Lesen der Userdaten", MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub writeToStadtXML(ByVal liste As ArrayList)
        writeToXML("stadt.xml", "Stadt", liste)
    End Sub
    ''' <summary>
    ''' The chosen resorts of all countries, which autoSync reads back with readFromSchneeXML.
    ''' </summary>
    Public Sub writeToSchneeXML(ByVal liste As ArrayList)
        writeToXML("snow.xml", "Schnee", liste)
    End Sub
    ''' <summary>
    ''' Replaces the file with a CONFIG root that has one element per list entry, each holding an
    ''' anzeigen child. For example, {"A","B"} gives two Stadt elements with texts A and B, in list
    ''' order. For Each converts each item to String.
    ''' </summary>
    Private Sub writeToXML(ByVal datei As String, ByVal element As String, ByVal liste As ArrayList)
        Dim position As String
        Try
            xmls = New System.Xml.XmlTextWriter(pfad + datei, Nothing)
            xmls.WriteStartDocument()
            xmls.WriteStartElement("CONFIG")
            For Each position In liste
                xmls.WriteStartElement(element)
                xmls.WriteElementString("anzeigen", position)
                xmls.WriteEndElement()
            Next
            xmls.WriteEndElement()
            xmls.WriteEndDocument()
            xmls.Flush()
            xmls.Close()
        Catch
            MsgBox("Fehler bei XML to " & element)
        End Try
    End Sub

    ''' <summary>
    ''' Collects every text node value in document order, whatever the element names, so it returns
    ''' the entries from writeToStadtXML in their list order. A missing file gives an empty list.
    ''' </summary>
    Public Function readFromStadtXML() As ArrayList
        Dim teile As New ArrayList
        Dim nodenum As System.Xml.XmlNodeType
        Try
            If testFile("stadt.xml") Then
                xmlr = New System.Xml.XmlTextReader(pfad + "stadt.xml")
                ' Setting the resolver to Nothing stops the reader from resolving external
                ' references such as DTDs.
                xmlr.XmlResolver = Nothing
                While xmlr.Read
                    nodenum = xmlr.NodeType
                    Select Case nodenum
                        Case System.Xml.XmlNodeType.Element
                        Case System.Xml.XmlNodeType.Text
                            teile.Add(xmlr.Value)
                    End Select
                End While
                xmlr.Close()
            End If
        Catch
            If xmlr IsNot Nothing Then xmlr.Close()
            MsgBox("Fehler beim Lesen von StadtXML")
        End Try
        Return teile
    End Function
    ''' <summary>
    ''' Uses the same layout as writeToXML but with Position and pfad elements. readFromConfigXML
    ''' reads it back.
    ''' </summary>
    Public Sub writeToConfigXML(ByVal liste As ArrayList)
        Dim position As String
        Try
            xmls = New System.Xml.XmlTextWriter(pfad + "config.xml", Nothing)
            xmls.WriteStartDocument()
            xmls.WriteStartElement("CONFIG")
            For Each position In liste
                xmls.WriteStartElement("Position")
                xmls.WriteElementString("pfad", position)
                xmls.WriteEndElement()
            Next
            xmls.WriteEndElement()
            xmls.WriteEndDocument()
            xmls.Flush()
            xmls.Close()
        Catch
            MsgBox("Fehler beim Schreiben von ConfigXML")
        End Try
    End Sub
    ''' <summary>
    ''' Writes a single value under ConfigDaten/AutoSync/wert and replaces whatever the file held
    ''' before.
    ''' </summary>
    Public Sub writeToConfigDatenXML(ByVal wert As String)
        Try
            xmls = New System.Xml.XmlTextWriter(pfad + "configdaten.xml", Nothing)
            xmls.WriteStartDocument()
            xmls.WriteStartElement("ConfigDaten")

            xmls.WriteStartElement("AutoSync")
            xmls.WriteElementString("wert", wert)
            xmls.WriteEndElement()

            xmls.WriteEndElement()
            xmls.WriteEndDocument()
            xmls.Flush()
            xmls.Close()
        Catch
            MsgBox("Fehler beim Schreiben von ConfigDatenXML")
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the last text node value it meets and returns "" when the file does not exist.
    ''' </summary>
    Public Function readFromConfigDatenXML() As String
        Dim wert As String
        Dim nodenum As System.Xml.XmlNodeType

        Try
            If testFile("configdaten.xml") Then
                xmlr = New System.Xml.XmlTextReader(pfad + "configdaten.xml")
                xmlr.XmlResolver = Nothing
                While xmlr.Read
                    nodenum = xmlr.NodeType
                    Select Case nodenum
                        Case System.Xml.XmlNodeType.Element
                        Case System.Xml.XmlNodeType.Text
                            wert = xmlr.Value
                    End Select
                End While
                xmlr.Close()
            Else
                Return ""
            End If
        Catch
            If xmlr IsNot Nothing Then xmlr.Close()
            MsgBox("Fehler beim Lesen ConfigXML")
        End Try
        Return wert
    End Function
    ''' <summary>
    ''' The name is resolved against pfad. Exists is false both for a missing file and for a
    ''' directory.
    ''' </summary>
    Private Function testFile(ByVal file As String) As Boolean
        Dim info As New System.IO.FileInfo(pfad + file)
        Return info.Exists()
    End Function

    ''' <summary>
    ''' Reads back what writeToConfigXML wrote, as a list of text values in document order, or an
    ''' empty list if the file is missing.
    ''' </summary>
    Public Function readFromConfigXML() As ArrayList
        Dim teile As New ArrayList
        Dim nodenum As System.Xml.XmlNodeType
        Try
            If testFile("config.xml") Then
                xmlr = New System.Xml.XmlTextReader(pfad + "config.xml")
                xmlr.XmlResolver = Nothing
                While xmlr.Read
                    nodenum = xmlr.NodeType
                    Select Case nodenum
                        Case System.Xml.XmlNodeType.Element
                        Case System.Xml.XmlNodeType.Text
                            teile.Add(xmlr.Value)
                    End Select
                End While
                xmlr.Close()
            End If
        Catch
            If xmlr IsNot Nothing Then xmlr.Close()
            MsgBox("Fehler beim Lesen ConfigXML")
        End Try
        Return teile
    End Function
End Class
