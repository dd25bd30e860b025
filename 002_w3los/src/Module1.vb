' Reads two text lines for today's date from an XML file next to the executable and publishes them
' to a registry key under HKLM, along with a display height and a show flag. Main opens the key
' into the shared reg field and stops early when the flag "showlos" is "2". Otherwise it sets the
' shared pfad directory and calls readLosXML. readLosXML finds the entry and passes its result to
' writeLosToReg, and that result is two empty strings when the file or the date is absent.
' writeLosToReg compares the new first line with the one stored before to adjust "hohe". Both
' shared fields must be set before readLosXML runs.
Imports System
Imports System.Xml
Imports System.IO

Module Module1

    Private reg As Microsoft.Win32.RegistryKey
    Private pfad As String							'ExcutePath


    Sub Main()

        Try
            ' CreateSubKey opens the key writable or creates it, and if that fails the program
            ' ends without touching anything.
            reg = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Apps\wetter3MK")
        Catch
            Exit Sub
        End Try

        Dim s As String = reg.GetValue("showlos").ToString()
        s = s.Trim()
        ' A value of "2" disables the feature entirely, so neither the file nor the stored lines
        ' are touched.
        If s = "2" Then
            GoTo NoInfo
        End If

        pfad = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' The trailing backslash lets testFile and readLosXML append a bare file name.
        pfad &= "\"

        readLosXML()

NoInfo:
        reg.Close()
        s = Nothing
        reg = Nothing
        pfad = Nothing
    End Sub

    Sub readLosXML()
        Dim todayDatum As String
        Dim linie1 As String = ""
        Dim linie2 As String = ""
        Dim xmlrdr As XmlTextReader = Nothing

        Try
            todayDatum = getDatum()
            If (testFile("ltage.xml") = True) Then
                xmlrdr = New XmlTextReader(pfad & "ltage.xml")
                While (xmlrdr.Read())
                    Select Case xmlrdr.NodeType
                        Case XmlNodeType.Element
                            If xmlrdr.Name.ToString.Trim = "datum" Then
                                xmlrdr.Read()
                                ' Dates are compared as text in getDatum's form, for example
                                ' "5.3." on 5 March, so the file must use the same unpadded day
                                ' and month.
                                If xmlrdr.Value = getDatum() Then
                                    ' The four reads step over a fixed node layout after the date
                                    ' text to land on the next text value, so a change in the
                                    ' file's structure or whitespace shifts which value is taken.
                                    xmlrdr.Read()
                                    xmlrdr.Read()
                                    xmlrdr.Read()
                                    xmlrdr.Read()
                                    linie1 = xmlrdr.Value.ToString.Trim
                                    xmlrdr.Read()
                                    xmlrdr.Read()
                                    xmlrdr.Read()
                                    xmlrdr.Read()
                                    linie2 = xmlrdr.Value.ToString.Trim
                                    GoTo NoMoreRead
                                End If
                            End If
                    End Select
                End While
NoMoreRead:
                xmlrdr.Close()
            End If
            ' With no file or no matching date both lines stay empty, which writeLosToReg treats
            ' as the lines vanishing.
            writeLosToReg(linie1, linie2)

        Catch
            xmlrdr.Close()
        End Try

        xmlrdr = Nothing
        todayDatum = Nothing
        linie1 = Nothing
        linie2 = Nothing
    End Sub

    Sub writeLosToReg(line1 As String, line2 As String)
        Dim out As Integer
        Dim vorherigeZeile1 As String

        Try
            vorherigeZeile1 = reg.GetValue("losline1").ToString.Trim
            ' An empty first line is stored without a prefix so the next run still sees it as
            ' empty.
            If line1 <> "" Then
                line1 = getDatum() & ": " & line1
            End If

            reg.SetValue("losline1", line1)
            reg.SetValue("losline2", line2)

            ' The previous first line is read before it is overwritten. Height changes only
            ' when the lines appear or vanish, so repeated runs add or remove 22 just once.
            If vorherigeZeile1 = "" And line1 <> "" Then
                out = Integer.Parse(reg.GetValue("hohe").ToString())
                out += 22
                reg.SetValue("hohe", out)
                out = 1
                reg.SetValue("showlos", out)
            End If
            If vorherigeZeile1 <> "" And line1 = "" Then
                out = Integer.Parse(reg.GetValue("hohe").ToString())
                out -= 22
                reg.SetValue("hohe", out)
                out = 0
                reg.SetValue("showlos", out)
            End If
            ' When no lines were shown before and none are shown now, only the flag is cleared and
            ' the height is left unchanged.
            If vorherigeZeile1 = "" And line1 = "" Then
                out = 0
                reg.SetValue("showlos", out)
            End If
        Catch
        End Try

        out = 0
        vorherigeZeile1 = Nothing
    End Sub

    Function testFile(file As String) As Boolean
        Try
            Dim fi As New FileInfo(pfad & file)
            Return fi.Exists
        Catch
            Return False
        End Try
    End Function

    Function getDatum() As String
        Try
            Dim Jetzt As DateTime
            Jetzt = DateTime.Now
            ' The result has no zero padding and no year, and it ends with a dot.
            Return Jetzt.Day.ToString & "." & Jetzt.Month.ToString & "."
        Catch
            Return "FE:"
        End Try
    End Function

End Module
