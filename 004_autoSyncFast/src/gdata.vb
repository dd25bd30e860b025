''' <summary>
''' Shared state for the whole process: the login name, password and new-user flag that registrieren
''' sends, a five-entry country-code table (indices 0 to 4) that is filled only when initWerte is
''' called, plus a selected index, and the fixed file names of the user and snow XML data files and
''' their schemas.
''' </summary>
Public Class gdata
    Public Shared newUser As Boolean
    Public Shared user As String
    Public Shared password As String
    Public Const VERSION = "2.5 Beta 1"

    Public Shared skiland(4) As String
    Public Shared skilandIndex As Integer
    Shared Sub initWerte()
        skiland(0) = "DE"
        skiland(1) = "AT"
        skiland(2) = "CH"
        skiland(3) = "FR"
        skiland(4) = "IT"
    End Sub

    Public Const userFileXML = "userdat.xml"
    Public Const userFileXSD = "userdat.xsd"

    Public Const schneeRegionFile = "snowregion.xml"
    Public Const schneeRegionFileXSD = "snowregion.xsd"
    Public Const schneeRegionSyncFile = "snowregionsync.xml"
    Public Const schneeRegionSyncFileXSD = "snowregionsync.xsd"
    Public Const schneeDatenFile = "snowdaten.xml"
    Public Const schneeDatenFileXSD = "snowdaten.xsd"
    Public Const schneeConfigFile = "snow.xml"

End Class
