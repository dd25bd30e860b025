Imports System.IO
Imports System.Reflection
''' <summary>
''' Writes byte arrays to files in the directory that holds the executing assembly. The constructor
''' fixes that directory once, with a trailing backslash, so saveFile only appends a bare file name.
''' </summary>
Public Class fileWork

    Private pfad As String

    Public Sub New()
        pfad = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        pfad = pfad & "\"
    End Sub

    Public Function getAppPfad() As String
        Return pfad
    End Function

    Public Function saveFile(ByVal filename As String, ByVal filedaten() As Byte) As Boolean
        filename = pfad & filename
        Dim datei As FileStream = Nothing
        Try
            ' FileMode.Create replaces an existing file; any failure makes saveFile return False
            ' instead of throwing.
            datei = New FileStream(filename, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
            Dim bw As New BinaryWriter(datei)
            bw.Write(filedaten)
            bw.Flush()
            bw.Close()
            datei.Close()
        Catch
            If datei IsNot Nothing Then datei.Close()
            Return False
        End Try
        Return True
    End Function

End Class
