Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' The sync service's stand-in, started with a key of the test run's own for the tests of the
''' "suite" collection and stopped after them. The tests run under stubs/pda-netz, which resolves
''' the service's host names to this machine.
''' </summary>
Public Class StandIn
    Implements IDisposable

    Public Shared ReadOnly Ordner As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "wettersync", "bin"))
    Public ReadOnly Key As String = Guid.NewGuid().ToString("N")
    Private ReadOnly prozess As Process

    Public Sub New()
        prozess = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Ordner, "wettersync.exe") & """ --key " & Key) With {.UseShellExecute = False})
        For versuch As Integer = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", 80)
                    If prozess.HasExited Then Exit For
                    Return
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException("the service stand-in does not answer, or port 80 is taken")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        prozess.Kill()
        prozess.WaitForExit()
    End Sub
End Class

''' <summary>
''' Tests that share the registry or the service stand-in run one after another.
''' </summary>
<CollectionDefinition("suite", DisableParallelization:=True)>
Public Class SuiteCollection
    Implements ICollectionFixture(Of StandIn)
End Class
