''' <summary>
''' The snow report's text helpers, which w3steuer's helper shares.
''' </summary>
Partial Public Class helper
    ''' <summary>
    ''' Turns an ISO-style date into day.month.two-digit-year, and answers "k.A." for any input it
    ''' cannot read.
    ''' </summary>
    Public Shared Function getAnzeigeDateSnow(ByVal datum As String) As String
        'erwartet 2005-07-25 und gibt 25.7.05 zurück
        datum = datum.Trim
        ' Only exactly ten characters after trimming pass, so "2005-7-25" (nine characters) gives
        ' "k.A." before any split.
        If datum.Length <> 10 Then
            datum = "k.A."
            Return datum
        End If
        Dim arr() As String
        arr = datum.Split(New Char() {"-"c})
        If arr.Length <> 3 Then
            datum = "k.A."
            Return datum
        End If
        Try
            Dim jahr As Int32 = Integer.Parse(arr(0))
            Dim monat As Int32 = Integer.Parse(arr(1))
            Dim tag As Int32 = Integer.Parse(arr(2))
            ' Building the DateTime rejects impossible dates such as month 13 or 2005-02-30 by
            ' throwing, and the Catch turns that into "k.A."; non-numeric parts fail the same way
            ' in Integer.Parse.
            Dim di As DateTime = New DateTime(jahr, monat, tag)
            ' The numbers are printed as integers, so leading zeros are dropped: "2010-01-03"
            ' becomes "3.1.10".
            datum = tag.ToString & "." & monat.ToString & "." & jahr.ToString.Substring(2, 2)
            Return datum

        Catch ex As Exception
            Return "k.A."

        End Try


    End Function
    ''' <summary>
    ''' For text shaped "Ort (Region)", returns what lies between the first "(" and the text's last
    ''' character; text without "(" comes back whole.
    ''' </summary>
    Public Shared Function getSchneeNameRegion(ByVal text As String) As String
        'der text wird solange aufgeteilt,bis in region enthalten ist
        Dim arr() As String
        arr = text.Split(New Char() {"("c})
        If arr.Length >= 2 Then
            ' Dropping the last character removes the closing parenthesis: "Ort (Region)" splits
            ' into "Ort " and "Region)", which gives "Region".
            Return arr(1).Substring(0, arr(1).Length - 1).Trim
        Else
            Return text
        End If
    End Function
    ''' <summary>
    ''' The counterpart of getSchneeNameRegion: for "Ort (Region)" it returns "Ort", trimmed.
    ''' </summary>
    Public Shared Function getSchneeNameOrt(ByVal text As String) As String
        'der text wird solange aufgeteilt,bis in region enthalten ist
        Dim arr() As String
        arr = text.Split(New Char() {"("c})
        If arr.Length >= 2 Then
            Return arr(0).Trim
        Else
            Return text
        End If
    End Function
    ''' <summary>
    ''' Trimming and lowercasing first lets " Pulver " match "pulver" and give "q2".
    ''' </summary>
    Public Shared Function getSnowCondFile(ByVal text As String) As String
        text = text.Trim
        text = text.ToLower
        Select Case text
            Case "keine meldung"
                Return "q0"
            Case "keine angabe"
                Return "q0"
            Case "pulver"
                Return "q2"
            Case "hart"
                Return "q2"
            Case "pulver / hart"
                Return "q2"
            Case "hart / pulver"
                Return "q2"
            Case "pulver / nass"
                Return "q2"
            Case "gut"
                Return "q5"
            Case "mäßig"
                Return "q4"
            ' The entity-spelled form maps to the same code as "mäßig".
            Case "m&auml &szlig ig"
                Return "q4"
            Case "fahrbar"
                Return "q4"
            Case "geschlossen"
                Return "q1"
            Case "schlecht"
                Return "q3"
            Case "sehr gut"
                Return "q6"
            ' Any unlisted condition falls back to "q0", as do the two "no report" texts.
            Case Else
                Return "q0"
        End Select

    End Function
    ''' <summary>
    ''' Normalises the text the same way as getSnowCondFile but returns the "z" codes; unknown text
    ''' gives "z0".
    ''' </summary>
    Public Shared Function getRunsCondFile(ByVal text As String) As String
        text = text.Trim
        text = text.ToLower
        Select Case text
            Case "saisonschluss"
                Return "z1"
            Case "fahrbar"
                Return "z3"
            Case "keine Meldung"
                Return "z0"
            Case "gut"
                Return "z4"
            Case "geschlossen"
                Return "z1"
            Case "sehr gut"
                Return "z5"
            Case "gut-fahrbar"
                Return "z4"
            Case "fahrbar-gut"
                Return "z3"
            Case "mäßig"
                Return "z3"
            Case "m&auml &szlig ig"
                Return "z3"
            Case "schlecht"
                Return "z2"
            Case Else
                Return "z0"
        End Select

    End Function
    ''' <summary>
    ''' Unlike the two mappers, it compares exactly, without trimming or lowercasing, and rewrites
    ''' only the entity-spelled "mäßig".
    ''' </summary>
    Public Shared Function textVerbessern(ByVal text) As String
        Select Case text
            Case "m&auml &szlig ig"
                Return "mäßig"
            Case Else
                Return text
        End Select
    End Function
End Class
