' Looks up today's entry in ltage.xml, found in the directory of the executing assembly, and
' stores its two text lines under the wetter3MK registry key as losline1 and losline2. The
' constructor opens the key and builds the directory path. readLosXML then scans the file for a
' datum element equal to getDatum and passes the lines to writeLosToReg. When no line is found for
' today, writeLosToReg also lowers the stored hohe value by 20 and writes 0 to showlos, so callers
' that set hohe must do that before calling readLosXML.
Imports System.IO
Imports Microsoft.Win32

Public Class LosTage
    Dim pfad As String

    Dim reg As RegistryKey

    Public Sub New()
        Try
            ' CreateSubKey opens the key or creates it; if that throws, the constructor returns
            ' before pfad is set.
            reg = Registry.LocalMachine.CreateSubKey("Software\Apps\wetter3MK")
        Catch ex As Exception
            Exit Sub
        End Try

        pfad = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        ' The trailing backslash lets file names be appended directly, as in testFile and the
        ' reader path.
        pfad &= "\"
    End Sub

    Public Sub readLosXML()
        'Erzeugt einen neuen XML Reader der die Datei ltage.xml ausliest
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim local As String

        Dim xmlr As Xml.XmlTextReader
        Try
            local = getDatum()

            If testFile("ltage.xml") Then
                xmlr = New Xml.XmlTextReader(pfad & "ltage.xml")

                Do While (xmlr.Read())
                    Select Case xmlr.NodeType
                        Case Xml.XmlNodeType.Element
                            If xmlr.Name.ToString.Trim = "datum" Then
                                xmlr.Read()
                                ' The preceding Read moved onto the text inside datum, which must
                                ' equal today's string exactly, e.g. "5.3." on the fifth of March,
                                ' with no leading zeros.
                                If xmlr.Value = getDatum() Then
                                    ' The fixed run of Read calls depends on the exact node order
                                    ' after the matching text node; line1 and line2 take the Value
                                    ' of whatever node the fourth and eighth Read land on, so
                                    ' reformatting the file changes what is read.
                                    xmlr.Read() 'datum
                                    xmlr.Read() 'lostag
                                    xmlr.Read()
                                    xmlr.Read() 'logo
                                    line1 = xmlr.Value.ToString.Trim()
                                    xmlr.Read() 'Text2
                                    xmlr.Read() 'lostag2
                                    xmlr.Read()
                                    xmlr.Read() 'logo2
                                    line2 = xmlr.Value

                                    Exit Do
                                End If
                            End If
                        Case Else
                    End Select
                Loop
                xmlr.Close()
            End If

            ' Also runs when the file is missing or no date matched; empty strings are then
            ' written and the height adjustment in writeLosToReg applies.
            Me.writeLosToReg(line1, line2)

        Catch ex As Exception
            xmlr.Close()
        End Try

        xmlr = Nothing
        local = Nothing
        line1 = Nothing
        line2 = Nothing
    End Sub

    Private Sub writeLosToReg(ByVal line1 As String, ByVal line2 As String)
        Dim hohe As Integer

        Try
            Dim temp As String = reg.GetValue("losline1").ToString.Trim

            ' Only a found line gets the date prefix, e.g. "5.3.: " followed by the text.
            If line1 <> "" Then
                line1 = getDatum() & ": " & line1
            End If

            reg.SetValue("losline1", line1)
            reg.SetValue("losline2", line2)

            ' An empty line1 means no entry for today, so hohe loses 20 and showlos becomes 0;
            ' regcom.getShowLostage still reads 0 as shown, since only 2 means hidden.
            If line1 = "" Then
                'höhe um 20 verkleinern
                hohe = Integer.Parse(reg.GetValue("hohe").ToString)
                hohe -= 20
                reg.SetValue("hohe", hohe)
                hohe = 0
                'nun platzhalter rein
                reg.SetValue("showlos", hohe)

            End If


        Catch ex As Exception
            MsgBox("Fehler beim Schreiben von Reg: LosToReg")
        End Try

    End Sub

    Private Function testFile(ByVal file As String) As Boolean
        Dim f As New System.IO.FileInfo(pfad & file)
        Return f.Exists
    End Function

    ''' <summary>
    ''' Day and month are not padded, e.g. the twelfth of November gives "12.11."; the datum values
    ''' in ltage.xml must use the same form.
    ''' </summary>
    Private Function getDatum() As String
        Dim d As DateTime = DateTime.Now
        Dim temp As String

        temp = d.Day.ToString & "." & d.Month.ToString & "."
        Return temp
    End Function


End Class
