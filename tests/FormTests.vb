' The GUI tests share one display and the clipboard, so no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Form1's jobs, through a shown Form1 with its own copy of the shipped setting.ini.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' The error line Convert writes for a source line too long for a page: 9 characters against a
    ''' limit of 8, which is 4 by 2 cells, followed by the line itself.
    ''' </summary>
    Private Const ErrorText As String = "★★★★要修正行：★文字数：9★制限数：8★★★★123456789"

    Private Shared Function ShowForm() As Form1
        ' comCls1's shared ini path is set before the form is built, so each test reads and saves
        ' its own fresh copy of setting.ini.
        comCls1.pstrIniFilePath = IO.Path.GetTempFileName()
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "setting.ini"), comCls1.pstrIniFilePath, True)
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    Private Shared Function FindIn(form As Form, name As String) As Control
        Return comCls1.FindControl(form, name)
    End Function

    ''' <summary>Pumps the message loop until done holds, for 20 seconds at the most.</summary>
    Private Shared Sub PumpUntil(done As Func(Of Boolean))
        Dim limit As DateTime = DateTime.Now.AddSeconds(20)
        ' The 20-second limit keeps a stuck conversion from hanging the run; the test then fails
        ' on its asserts instead.
        Do Until done() OrElse DateTime.Now > limit
            ' DoEvents lets the shown form handle its queued messages between checks, and the
            ' Sleep keeps the loop from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Presses 変換 on text with a page of width by height cells and returns TextBox1.</summary>
    Private Shared Function Convert(form As Form1, text As String, Optional width As String = "4", Optional height As String = "2") As String
        FindIn(form, "TextWmoji").Text = width
        FindIn(form, "TextHmoji").Text = height
        FindIn(form, "TextBox2").Text = text
        DirectCast(FindIn(form, "Button1"), Button).PerformClick()
        ' The wait relies on Button1 being disabled while a conversion runs, so its return to
        ' enabled marks the end.
        PumpUntil(Function() FindIn(form, "Button1").Enabled)
        Return FindIn(form, "TextBox1").Text
    End Function

    ''' <summary>The text of Mono's message box, kept in its field msgbox_text.</summary>
    Private Shared Function MessageText(box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
    End Function

    Private Shared Function Lines(ParamArray texts As String()) As String
        ' Every line, the last included, ends in CRLF, as in TextBox1's output: Lines("a", "b")
        ' gives "a" CRLF "b" CRLF.
        Return String.Join(vbCrLf, texts) & vbCrLf
    End Function

    <Fact>
    Public Sub StartShowsTheSettingsFile()
        Using form As Form1 = ShowForm()
            Dim names As String() = {"TextWmoji", "TextHmoji", "txt改行", "txt改項", "txtMusi", "txtLineMusi", "txt改項check"}
            ' The expected values are those of the shipped setting.ini, in the order of names: 30
            ' by 10 cells, the line and page end replacements, then the ignore, line-ignore and
            ' reset settings.
            Assert.Equal({"30", "10", "$1@r", "$1@pcm", "@r", "^;", "@pcm"}, names.Select(Function(n) FindIn(form, n).Text))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingSavesTheSettings()
        Dim form As Form1 = ShowForm()
        FindIn(form, "TextWmoji").Text = "12"
        form.Close()
        Assert.Equal("12", comCls1.GetIni("DEF", "横", ""))
        Using again As New Form1()
            again.Show()
            Assert.Equal("12", FindIn(again, "TextWmoji").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConvertTagsEachLine()
        Using form As Form1 = ShowForm()
            ' The input mixes LF and CRLF ends; each source line still becomes one output line
            ' with @r, and a 30 by 10 page never fills.
            Assert.Equal(Lines("abc@r", "def@r", "ghi@r"), Convert(form, "abc" & vbLf & "def" & vbCrLf & "ghi", "30", "10"))
            Assert.Equal("完了しました。", FindIn(form, "Label3").Text)
        End Using
    End Sub

    <Fact>
    Public Sub PagesFillByWholeRows()
        Using form As Form1 = ShowForm()
            ' 4 x 2 cells: "cdefg" takes two rows and first closes the page; "jkl" fills it exactly;
            ' "123456789" needs twelve cells, more than a page.
            Assert.Equal(Lines("ab@r", "@pcm", "cdefg@r", "@pcm", "hi@r", "jkl@pcm", "@pcm", "@pcm" & ErrorText & "@pcm"),
                         Convert(form, String.Join(vbLf, "ab", "cdefg", "hi", "jkl", "123456789")))
        End Using
    End Sub

    <Fact>
    Public Sub IgnoreRulesAndResetMarker()
        Using form As Form1 = ShowForm()
            ' On 4 by 2 cells the line starting with ; is dropped, the @r in a@rb is removed, and
            ' a @pcm already in a line ends the page there and moves the rest onto new lines.
            Assert.Equal(Lines("ab@r", "@pcm", "cdefg@pcm", "hi@pcm", "jk@r", "a@pcm", "map@r"),
                         Convert(form, String.Join(vbLf, ";skipped", "a@rb", "@r", "cdefg@pcmhi@pcmjk", "a@pcmmap")))
            ' Empty 無視, 行無視 and リセット settings remove, skip and mark nothing.
            For Each name As String In {"txtMusi", "txtLineMusi", "txt改項check"}
                FindIn(form, name).Text = ""
            Next
            ' With all three cleared, @pcm and the leading ; pass through and each line just gets
            ' @r.
            Assert.Equal(Lines("a@pcmb@r", ";c@r"), Convert(form, "a@pcmb" & vbLf & ";c", "30", "10"))
        End Using
    End Sub

    <Fact>
    Public Sub GridSizeThatIsNoNumberShowsTheError()
        Using form As Form1 = ShowForm()
            FindIn(form, "TextWmoji").Text = "x"
            DirectCast(FindIn(form, "Button1"), Button).PerformClick()
            ' The error box is a new open form, so the wait ends once a second form is open and
            ' the newest one is taken.
            PumpUntil(Function() Application.OpenForms.Count > 1)
            Dim box As Form = Application.OpenForms(Application.OpenForms.Count - 1)
            Dim message As String = MessageText(box)
            box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
            PumpUntil(Function() FindIn(form, "Button1").Enabled)
            Dim expected As String = ""
            Try
                Dim width As Integer = CInt("x")
            Catch ex As InvalidCastException
                ' The expected text is built from the runtime's own CInt failure message after the
                ' prefix 13 and a space, so it holds in any message language.
                expected = "13 " & ex.Message
            End Try
            Assert.Equal(expected, message)
            Assert.True(FindIn(form, "Button1").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ShowMakesTheOutputVisible()
        Using form As Form1 = ShowForm()
            Assert.False(FindIn(form, "TextBox1").Visible)
            DirectCast(FindIn(form, "Button3"), Button).PerformClick()
            Assert.True(FindIn(form, "TextBox1").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub CopyPutsCrLfLinesOnTheClipboard()
        Using form As Form1 = ShowForm()
            FindIn(form, "TextBox1").Text = "a@r" & vbLf & "b@r" & vbCr & "c@pcm"
            DirectCast(FindIn(form, "Button2"), Button).PerformClick()
            ' A lone LF is dropped, joining a@r and b@r, while a lone CR becomes CRLF.
            Assert.Equal("a@rb@r" & vbCrLf & "c@pcm", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub FileOutputWritesShiftJis()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        Dim shown As String = Nothing
        ' A Windows Forms timer ticks on the UI thread even while a modal dialog runs, so it can
        ' answer the dialogs that PerformClick waits on.
        Using form As Form1 = ShowForm(), answer As New Timer() With {.Interval = 300}
            ' Answers the newest box as a user would: the save dialog gets the path and Save, a
            ' message box OK.
            AddHandler answer.Tick, Sub()
                                        Dim box As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                        ' With no dialog open, the newest form is the main one and
                                        ' the tick does nothing.
                                        If box Is form Then Return
                                        ' The save dialog is known by its name box holding the
                                        ' default file name.
                                        Dim nameBox As ComboBox = box.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.Text = "kag_kas_シナリオ編集.txt")
                                        If nameBox IsNot Nothing Then
                                            nameBox.Text = path
                                            ' The Save click is queued with BeginInvoke so that it
                                            ' runs after this tick returns.
                                            box.BeginInvoke(New MethodInvoker(AddressOf box.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick))
                                        ElseIf box.AcceptButton IsNot Nothing Then
                                            ' Any other box with an accept button is taken as a
                                            ' message box, and its text is kept for the asserts.
                                            shown = MessageText(box)
                                            box.BeginInvoke(New MethodInvoker(AddressOf DirectCast(box.AcceptButton, Button).PerformClick))
                                        End If
                                    End Sub
            answer.Start()
            FindIn(form, "TextBox1").Text = "シナリオ@r" & vbCrLf
            DirectCast(FindIn(form, "btnOutFile"), Button).PerformClick()
            ' After a save, the message box shows the path itself.
            Assert.Equal(path, shown)
            ' The file holds exactly the Shift_JIS bytes of the text, with no byte order mark.
            Assert.Equal(Text.Encoding.GetEncoding("shift_jis").GetBytes("シナリオ@r" & vbCrLf), IO.File.ReadAllBytes(path))
            Assert.Equal("シナリオ@r" & vbCrLf, Clipboard.GetText())
            ' A target that cannot be written gives the error in a message box.
            path = "/proc/" & IO.Path.GetFileName(path)
            DirectCast(FindIn(form, "btnOutFile"), Button).PerformClick()
            answer.Stop()
            ' The expected ending is the runtime's own message for writing the same path, so no
            ' message text is fixed here.
            Assert.EndsWith(" " & Record.Exception(Sub() IO.File.WriteAllText(path, "")).Message, shown)
        End Using
    End Sub

    <Fact>
    Public Sub CtrlASelectsAll()
        Using form As Form1 = ShowForm()
            For Each name As String In {"TextBox1", "TextBox2"}
                Dim box As TextBox = DirectCast(FindIn(form, name), TextBox)
                box.Text = "abc def"
                box.Select(0, 0)
                ' Through OnKeyDown, so that the event reaches TextBox1_KeyDown.
                GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New KeyEventArgs(Keys.Control Or Keys.A)})
                ' All 7 characters of "abc def" end up selected, starting from a cursor at 0.
                Assert.Equal(7, box.SelectionLength)
            Next
        End Using
    End Sub
End Class
