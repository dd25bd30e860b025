Public Class SyncDllTests

    ' The key request sends the SHA-1 hex of the device id; MD5 hex, and both as Base64.
    <Fact>
    Public Sub HashesOfAText()
        Dim h As New syncDLL.hash
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", h.MD5Hex("abc"))
        Assert.Equal("kAFQmDzST7DWlj99KOF/cg==", h.MD5Bin("abc"))
        Assert.Equal("a9993e364706816aba3e25717850c26c9cd0d89d", h.SHA1Hex("abc"))
        Assert.Equal("qZk+NkcGgWq6PiVxeFDCbJzQ2J0=", h.SHA1Bin("abc"))
    End Sub

End Class
