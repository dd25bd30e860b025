''' <summary>
''' Process-wide shared state of the control program; user and password are sent with the key
''' request. A module, so that syncSnow reads skiland, skilandIndex and newSchneeRegion unqualified.
''' </summary>
Public Module gData
    Public newUser As Boolean
    Public user As String
    Public password As String

    ''' <summary>
    ''' The snow report that detailView paints.
    ''' </summary>
    Public detailAnzeige As DataTable

    ''' <summary>
    ''' The countries with ski resorts; skilandIndex is the one chosen.
    ''' </summary>
    Public skiland() As String = {"DE", "AT", "CH", "FR", "IT"}
    Public skilandIndex As Integer

    ''' <summary>
    ''' Set, getSchneeRegionen reloads the resort list from the server.
    ''' </summary>
    Public newSchneeRegion As Boolean
End Module
