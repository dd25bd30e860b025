''' <summary>
''' Obtains and holds a communication ID for the sync service. sendeKeyAnfrage sends a self-checking
''' request token built by makePRComID, stores the returned ID in the shared comId and verifies it
''' with the service. The token embeds its own random seed, so checkPRComID can rebuild it and
''' compare. Static ID strings and a user-derived value from getComID2 feed the password checks in
''' kommunikation.
''' </summary>
Public Class secure
    ''' <summary>
    ''' Shared across all instances and read by kommunikation.getFile; "0" marks an ID the service
    ''' rejected.
    ''' </summary>
    Public Shared comId As String
    Dim sy As New syncDLL.Sync.Service1
    ''' <summary>
    ''' Two-digit prefix of every token; checkPRComID rejects any token with another prefix.
    ''' </summary>
    Const ver As String = "01"


    Public Function sendeKeyAnfrage(ByVal user As String, ByVal password As String, ByVal deviceID As String) As String
        Dim pr As String = makePRComID()
        Dim id As String = sy.getComID(pr, user, password, deviceID)
        ' An empty ID means the request failed. On success the result is an empty string; if the
        ' service rejects the ID, comId is reset and the ID itself is returned.
        If id.Length = "0" Then
            Return "Falsche Version oder anderer Fehler"
        Else
            comId = id
            If Not sy.checkComID(comId) Then
                comId = "0"
                Return id
            End If
            Return ""
        End If

    End Function

    Private Function makePRComID(Optional ByVal id As Integer = 0) As String
        Dim dt As DateTime = DateTime.Now
        Dim val As Long

        ' Seed 0 builds a new token from the clock; any other value rebuilds the token for that
        ' seed, which checkPRComID relies on.
        If id = 0 Then
            val = dt.Ticks
            val = Math.Round(val / 50000000000) + dt.Second - (dt.Millisecond * 100)
        Else
            val = id
        End If


        ' The same seed yields the same random run, so the token is reproducible from the embedded
        ' seed.
        Dim ran As New Random(val)
        Dim i As Integer
        Dim ret As String
        For i = 0 To 6
            ret = ret & ran.Next.ToString
        Next
        ' The offset seed is stored between the two random runs; checkPRComID subtracts the same
        ' offset.
        val = val + 2324162
        Dim l1 As Integer = ret.Length
        Dim l2 As Integer = val.ToString.Length
        ret = ret & val.ToString


        For i = 0 To 4
            ret = ret & ran.Next.ToString
        Next
        ' Final layout: version, seed length (2 digits), first run length (2 digits), first run,
        ' offset seed, second run. With a 45-digit first run and a 7-digit seed, the seed starts
        ' at index 51.
        If l1 < 10 Then
            ret = "0" & l1.ToString + ret
        Else
            ret = l1.ToString + ret
        End If
        If l2 < 10 Then
            ret = "0" & l2.ToString + ret
        Else
            ret = l2.ToString + ret
        End If

        Return ver & ret
    End Function

    Private Function checkPRComID(ByVal comID As String) As Boolean

        Try
            Dim V As Integer = Integer.Parse(comID.Substring(0, 2))
            If V = Integer.Parse(ver) Then
                Dim t As Integer = Integer.Parse(comID.Substring(2, 2))
                Dim l1 As Integer = Integer.Parse(comID.Substring(4, 2))
                Dim id As Integer = Integer.Parse(comID.Substring(l1 + 6, t))
                id = id - 2324162
                ' Valid only if regenerating from the extracted seed reproduces the whole string;
                ' any parse or range error returns False.
                If makePRComID(id) = comID Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function
    Public Function getComIDSTATIC() As String
        Dim pre As String = "COM_ID_STATIC_PLACEHOLDER"
        Return pre
    End Function

    Public Function getComIDSTATIC1() As String
        Dim pre As String = "COM_ID_STATIC1_PLACEHOLDER"
        Return pre
    End Function

    Public Function getComID2(ByVal name As String) As String
        ' Names are padded to at least three characters: "" becomes "MKK", "A" becomes "AMK" and
        ' "Al" becomes "AlK".
        If name.Length < 2 Then
            name = name + "MK"
        End If

        If name.Length < 3 Then
            name = name + "K"
        End If

        Dim a As Integer = Asc(name.Substring(0, 1))
        Dim b As Integer = Asc(name.Substring(1, 1))
        Dim c As Integer = Asc(name.Substring(2, 1))
        Dim rand As New Random(a)
        Dim i As Integer
        Dim value As Double
        ' Seeded by the first character code and drawn b+1 times, so the first part is fixed per
        ' name; for "AlK", a=65, b=108 and c=75.
        For i = 0 To b
            value = rand.NextDouble
        Next
        ' Unseeded, so the part after the colon differs between calls.
        rand = New Random()
        value = value * c - a + b
        Dim ret As String = value.ToString & ":" & (rand.NextDouble * a).ToString
        Return ret
    End Function

End Class
