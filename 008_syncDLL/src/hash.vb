''' <summary>
''' Hashes a string with MD5 or SHA-1 and returns the digest as lowercase hex or Base64. Input is
''' encoded with Encoding.Default, the system's default code page, so non-ASCII text can hash
''' differently on machines with different code pages. Each method creates its own provider, so
''' calls share no state.
''' </summary>
Public Class hash
    Public Function MD5Hex(ByVal wert As String) As String


        '//First we need a MD5CryptoServiceProvider
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider

        '        //Secondly, lets get our strings into Byte Arrays so 
        '        //that  we can use the MD5 object

        Dim b_wert() As Byte = System.Text.Encoding.Default.GetBytes(wert)

        '        //Finally, MD5CryptoServiceProvider supports ComputeHash(), 
        '        //which can  operate over an array of bytes.
        Dim hash() As Byte = md5.ComputeHash(b_wert)

        Dim str_out As String
        str_out = ""

        For Each b As Byte In hash
            ' Pads single-digit bytes: &H0A becomes "0" & "a" = "0a". This keeps two characters
            ' per byte, giving 32 characters for MD5.
            If (b < 16) Then
                str_out = str_out & "0" & b.ToString("x")
            Else
                str_out = str_out & b.ToString("x")
            End If
        Next
        Return str_out
    End Function

    Public Function MD5Bin(ByVal wert As String) As String
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim b_wert() As Byte = System.Text.Encoding.Default.GetBytes(wert)
        Dim hash() As Byte = md5.ComputeHash(b_wert)

        Dim str_out As String
        str_out = ""

        ' A 16-byte MD5 digest encodes to 24 Base64 characters ending in "==".
        str_out = System.Convert.ToBase64String(hash, 0, hash.Length)


        Return str_out
    End Function

    Public Function SHA1Hex(ByVal wert As String) As String
        Dim sha As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim b_wert() As Byte = System.Text.Encoding.Default.GetBytes(wert)
        Dim hash() As Byte = sha.ComputeHash(b_wert)

        Dim str_out As String
        str_out = ""

        For Each b As Byte In hash
            ' The same padding applied to a 20-byte SHA-1 digest gives 40 hex characters.
            If (b < 16) Then
                str_out = str_out & "0" & b.ToString("x")
            Else
                str_out = str_out & b.ToString("x")
            End If
        Next
        Return str_out
    End Function

    Public Function SHA1Bin(ByVal wert As String) As String
        Dim sha As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim b_wert() As Byte = System.Text.Encoding.Default.GetBytes(wert)
        Dim hash() As Byte = sha.ComputeHash(b_wert)

        Dim str_out As String
        str_out = ""

        ' 20 bytes encode to 28 Base64 characters ending in one "=".
        str_out = System.Convert.ToBase64String(hash, 0, hash.Length)

        Return str_out
    End Function

End Class
