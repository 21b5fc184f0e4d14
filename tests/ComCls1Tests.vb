''' <summary>
''' comCls1's public calls.
''' </summary>
Public Class ComCls1Tests
    <Fact>
    Public Sub PutIniThenGetIniOnAnotherFile()
        Dim path As String = IO.Path.GetTempFileName()
        ' Both calls take the ini path last, so a temp file keeps comCls1's own settings file
        ' untouched.
        comCls1.PutIni("章", "名前", "第一話", path)
        Assert.Equal("第一話", comCls1.GetIni("章", "名前", "", path))
        ' A key missing from the section returns the default that was passed in.
        Assert.Equal("なし", comCls1.GetIni("章", "ない", "なし", path))
    End Sub

    <Fact>
    Public Sub FindControlSearchesInsideGroupBoxes()
        Using form As New Form1()
            ' TextWmoji sits in GroupBox1, so FindControl searches nested containers; an unknown
            ' name gives Nothing.
            Assert.Equal("GroupBox1", comCls1.FindControl(form, "TextWmoji").Parent.Name)
            Assert.Null(comCls1.FindControl(form, "NoSuchControl"))
        End Using
    End Sub

    <Fact>
    Public Sub GetAbsolutePathJoinsToTheBaseFolder()
        Assert.Equal("/tmp/a/b/c.txt", comCls1.GetAbsolutePath("/tmp/a/b/", "c.txt"))
        ' An empty base folder falls back to the application's base directory.
        Assert.Equal(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "c.txt"), comCls1.GetAbsolutePath("", "c.txt"))
    End Sub

    <Fact>
    Public Sub GetSoutaiPathDecodesAndUsesBackslashes()
        ' The result is URL-decoded, so the space stays a space, and it uses backslashes; the same
        ' folder gives "".
        Assert.Equal("sub dir\b.txt", comCls1.getSoutaiPath("/tmp/a/", "/tmp/a/sub dir/b.txt"))
        Assert.Equal("章\b.txt", comCls1.getSoutaiPath("/tmp/a/", "/tmp/a/章/b.txt"))
        Assert.Equal("", comCls1.getSoutaiPath("/tmp/a/", "/tmp/a/"))
    End Sub

    <Fact>
    Public Sub UrlEncodeAndDecodeRoundTrip()
        Dim encoded As String = comCls1.UrlEncode("あ a/1", Text.Encoding.UTF8)
        ' The space becomes +, the slash %2F, and あ its three UTF-8 bytes in upper-case hex.
        Assert.Equal("%E3%81%82+a%2F1", encoded)
        Assert.Equal("あ a/1", comCls1.UrlDecode(encoded, Text.Encoding.UTF8))
    End Sub

    <Fact>
    Public Sub GetRandomStaysBelowItsBound()
        Dim seen As New HashSet(Of Long)
        For i As Integer = 1 To 200
            seen.Add(comCls1.getRandom(3))
        Next
        ' Subset only checks that every value seen is 0, 1 or 2, not that all three appear.
        Assert.Subset(New HashSet(Of Long)({0, 1, 2}), seen)
    End Sub
End Class
