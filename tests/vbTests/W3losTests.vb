Imports System.IO

''' <summary>
''' The "suite" collection runs these tests one after another with the StandIn fixture, because each
''' one rewrites ltage.xml and the wetter3MK key that the other suite tests also use.
''' </summary>
<Collection("suite")>
Public Class W3losTests

    ''' <summary>
    ''' Day and month without leading zeros, each followed by a dot; 5 March gives "5.3.", which is
    ''' the datum form written into ltage.xml.
    ''' </summary>
    Friend Shared ReadOnly Heute As String = Date.Now.Day & "." & Date.Now.Month & "."

    ''' <summary>
    ''' ltage.xml beside w3los.exe, in the layout that the reader walks, with one entry.
    ''' </summary>
    Friend Shared Sub WriteLtage(ByVal datum As String)
        ' The file is overwritten on each call, so a test sees only the single entry it wrote.
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ltage.xml"),
            "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<ltage>" & vbLf & "  <tag>" & vbLf &
            "    <datum>" & datum & "</datum>" & vbLf &
            "    <lostag>Erste Zeile</lostag>" & vbLf &
            "    <lostag2>Zweite Zeile</lostag2>" & vbLf & "  </tag>" & vbLf & "</ltage>")
    End Sub

    <Fact>
    Public Sub TodaysLinesGoIntoTheRegistryAndRaiseTheHeightOnce()
        WriteLtage(Heute)
        ' showlos 0 with hohe 50 is the state before any lines are read.
        FreshKey("wetter3MK", "showlos", 0, "hohe", 50, "losline1", "")
        RunProgram("w3los.exe")
        Assert.Equal(Heute & ": Erste Zeile", Wert("wetter3MK", "losline1"))
        Assert.Equal("Zweite Zeile", Wert("wetter3MK", "losline2"))
        ' One read raises hohe by 22, from 50 to 72.
        Assert.Equal(72, Wert("wetter3MK", "hohe"))
        Assert.Equal(1, Wert("wetter3MK", "showlos"))

        ' A second run must not raise hohe again: showlos is already 1.
        RunProgram("w3los.exe")
        Assert.Equal(72, Wert("wetter3MK", "hohe"))
        Assert.Equal(1, Wert("wetter3MK", "showlos"))
    End Sub

    <Fact>
    Public Sub VanishingLinesLowerTheHeightAndShowlos2ReadsNothing()
        ' "30.2." matches no real day, so no entry is today's.
        WriteLtage("30.2.")
        FreshKey("wetter3MK", "showlos", 1, "hohe", 72, "losline1", "1.1.: alt", "losline2", "alt")
        RunProgram("w3los.exe")
        Assert.Equal("", Wert("wetter3MK", "losline1"))
        Assert.Equal("", Wert("wetter3MK", "losline2"))
        ' Without a line for today, hohe drops by 22, from 72 back to 50, and showlos goes back to
        ' 0.
        Assert.Equal(50, Wert("wetter3MK", "hohe"))
        Assert.Equal(0, Wert("wetter3MK", "showlos"))

        WriteLtage(Heute)
        ' With showlos 2, even today's entry is ignored, and hohe and showlos stay as they were.
        FreshKey("wetter3MK", "showlos", 2, "hohe", 50, "losline1", "")
        RunProgram("w3los.exe")
        Assert.Equal("", Wert("wetter3MK", "losline1"))
        Assert.Equal(50, Wert("wetter3MK", "hohe"))
        Assert.Equal(2, Wert("wetter3MK", "showlos"))
    End Sub

End Class
