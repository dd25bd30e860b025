''' <summary>
''' Program entry: creates a runSync, runs one goAllSync pass and then returns.
''' </summary>
Module Module1

    Sub Main()
        Dim sync As New runSync
        sync.goAllSync()
    End Sub

End Module
