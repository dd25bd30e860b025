Imports System.IO

''' <summary>
''' Shares the suite's serial run because these tests also rewrite the wetter2MK key.
''' </summary>
<Collection("suite")>
Public Class W3nortevikTests

    ''' <summary>
    ''' A file of the test's own, last written at the given time.
    ''' </summary>
    Private Shared Function Dated(ByVal name As String, ByVal zeit As Date) As String
        ' The same name always maps to the same file in the temp directory, so tests reuse and
        ' overwrite these files; only the write time matters, not the content.
        Dim f As String = Path.Combine(Path.GetTempPath(), "w3nortevik-" & name)
        File.WriteAllText(f, name)
        ' The time is set after writing, because the write itself would stamp the current time.
        File.SetLastWriteTime(f, zeit)
        Return f
    End Function

    <Fact>
    Public Sub TwoGroupsGetTheirDayLabelsFromTheNewestFileTimes()
        ' With show 2, group 1 is expected to take key 6's time, 2 Dec 2026, a Wednesday, over key
        ' 3's earlier 1 Dec. Group 2 should take key 9's 7 Dec, a Monday, over key 12's 3 Dec. The
        ' four labels after each date are the next weekdays' short names.
        FreshKey("wetter2MK", "show", 2,
            "3", Dated("a", #12/1/2026 10:00:00 AM#), "6", Dated("b", #12/2/2026 10:00:00 AM#),
            "9", Dated("c", #12/7/2026 10:00:00 AM#), "12", Dated("d", #12/3/2026 10:00:00 AM#))
        RunProgram("w3nortevik.exe")
        Assert.Equal({"Mi, 02.12.2026", "Do", "Fr", "Sa", "So"},
                     {Wert("wetter2MK", "w11"), Wert("wetter2MK", "w12"), Wert("wetter2MK", "w13"), Wert("wetter2MK", "w14"), Wert("wetter2MK", "w15")})
        Assert.Equal({"Mo, 07.12.2026", "Di", "Mi", "Do", "Fr"},
                     {Wert("wetter2MK", "w21"), Wert("wetter2MK", "w22"), Wert("wetter2MK", "w23"), Wert("wetter2MK", "w24"), Wert("wetter2MK", "w25")})
        ' Only two groups are shown, so a third group's label must not exist at all.
        Assert.Null(Wert("wetter2MK", "w31"))
    End Sub

    ''' <summary>
    ''' Group 3 reads keys 15, 18 and 21; a group whose files are all missing gets empty labels.
    ''' Show 0, or no show at all, writes nothing.
    ''' </summary>
    <Fact>
    Public Sub ThirdGroupReadsItsOwnKeysAndMissingFilesGiveEmptyLabels()
        ' No test writes this path, so it stands for a missing file.
        Dim fehlt As String = Path.Combine(Path.GetTempPath(), "w3nortevik-fehlt")
        FreshKey("wetter2MK", "show", 3,
            "3", Dated("a", #12/1/2026 10:00:00 AM#), "6", fehlt, "9", fehlt, "12", fehlt,
            "15", Dated("e", #12/10/2026 10:00:00 AM#), "18", Dated("f", #12/4/2026 10:00:00 AM#),
            "21", Dated("g", #12/8/2026 10:00:00 AM#), "24", Dated("h", #12/20/2026 10:00:00 AM#))
        RunProgram("w3nortevik.exe")
        Assert.Equal("Di, 01.12.2026", Wert("wetter2MK", "w11"))
        Assert.Equal("", Wert("wetter2MK", "w21"))
        Assert.Equal("", Wert("wetter2MK", "w25"))
        Assert.Equal("Do, 10.12.2026", Wert("wetter2MK", "w31"))
        ' The fifth label is four days after Thursday 10 Dec, a Monday.
        Assert.Equal("Mo", Wert("wetter2MK", "w35"))

        FreshKey("wetter2MK", "show", 0, "3", Dated("a", #12/1/2026 10:00:00 AM#))
        RunProgram("w3nortevik.exe")
        Assert.Null(Wert("wetter2MK", "w11"))
        ' No show value at all behaves like show 0.
        FreshKey("wetter2MK", "3", Dated("a", #12/1/2026 10:00:00 AM#))
        RunProgram("w3nortevik.exe")
        Assert.Null(Wert("wetter2MK", "w11"))
    End Sub

End Class
