''' <summary>
''' Reformats the lines of TextBox2 into paged text in TextBox1 on a background thread. Each line is
''' filtered, cleaned of ignored substrings and sized in whole rows of a fixed width, then written
''' with a line-end or page-end marker depending on how much of the page capacity (width times
''' height) it uses. The worker reads every control through OnUiThread and writes through SetText,
''' and both marshal to the UI thread with Invoke. ResetStart must run before the SetTextReg
''' methods, which share the paging counters; settings are loaded from an INI section at load and
''' saved on closing.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Characters per row, read from TextWmoji by ResetStart; GetMojiSu divides by it, so it must
    ''' be nonzero.
    ''' </summary>
    Private intWmoji As Integer = 0
    Private intHmoji As Integer = 0
    ''' <summary>
    ''' Page capacity in characters, rows times width; for example 20 by 5 gives 100.
    ''' </summary>
    Private intGokei As Integer = 0
    ''' <summary>
    ''' Characters already used on the current page, always counted in whole rows as GetMojiSu
    ''' returns them.
    ''' </summary>
    Private intCrrentCnt As Integer = 0
    Private strErrBun As String = ""
    Private Delegate Sub SetProgressValueDelegate(ByVal num As Integer)
    Private Const strBr As String = vbCrLf

    ''' <summary>
    ''' Captures the whole input as group 1, so a replacement text can place it with $1; for example
    ''' "&lt;$1&gt;" turns "abc" into "&lt;abc&gt;", and a replacement without $1 drops the input.
    ''' </summary>
    Private Const regTargetForAll As String = "(^.*?)$"
    Private Delegate Sub ThreadCompletedDelegate() 'スレッド処理完了時
    Private Delegate Sub SetTextBox(ByVal intType As Integer, ByRef txt As TextBox, ByVal str As String)
    Private workerThread As Threading.Thread
    Private obj As Object
    ''' <summary>
    ''' The values select which text box supplies the replacement in textReplace; they are Shared
    ''' fields, so Select Case compares them at run time.
    ''' </summary>
    Structure type_A
        Public Shared 改行 As Integer = 1
        Public Shared 改項 As Integer = 2
    End Structure

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub
    ''' <summary>
    ''' Runs on the worker before any line is processed; CInt throws on a non-numeric width or
    ''' height, and Button1_Click_shori's error handler then stops the run.
    ''' </summary>
    Private Sub ResetStart()
        intWmoji = CInt(OnUiThread(TextWmoji, Function(txt) txt.Text))
        intHmoji = CInt(OnUiThread(TextHmoji, Function(txt) txt.Text))
        intGokei = intHmoji * intWmoji
        intCrrentCnt = 0

        SetText(0, Me.TextBox1, "")
    End Sub
    ''' <summary>
    ''' Type 0 replaces the box's text and type 1 appends to it; called off the UI thread, it
    ''' re-invokes itself there, so the worker can append in order.
    ''' </summary>
    Private Sub SetText(ByVal type As Integer, ByRef txt As TextBox, ByVal text As String)
        If txt.InvokeRequired Then
            Dim d As New SetTextBox(AddressOf SetText)
            Me.Invoke(d, New Object() {type, txt, text})
        Else
            Select Case type
                Case 0
                    txt.Text = text
                Case 1
                    txt.Text = txt.Text + text
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Reads controls for the worker on the UI thread, the only thread that may touch them.
    ''' </summary>
    Private Function OnUiThread(Of T)(ByVal txt As TextBox, ByVal read As Func(Of TextBox, T)) As T
        ' Invoke blocks until the delegate returns, so the worker gets the value synchronously.
        Return DirectCast(Me.Invoke(read, txt), T)
    End Function
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        EndTask()
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StartSet()
    End Sub
    ''' <summary>
    ''' Every value comes from section DEF; the error template is only read here and goes into a
    ''' field, not a control, so EndTask does not write it back.
    ''' </summary>
    Private Sub StartSet()
        TextWmoji.Text = comCls1.GetIni("DEF", "横", "", "")
        TextHmoji.Text = comCls1.GetIni("DEF", "縦", "", "")
        txt改行.Text = comCls1.GetIni("DEF", "改行", "", "")
        txt改項.Text = comCls1.GetIni("DEF", "改項", "", "")
        txtMusi.Text = comCls1.GetIni("DEF", "無視", "", "")
        txtLineMusi.Text = comCls1.GetIni("DEF", "行無視", "", "")
        txt改項check.Text = comCls1.GetIni("DEF", "リセット", "", "")
        strErrBun = comCls1.GetIni("DEF", "エラー文", "", "")
    End Sub
    Private Sub EndTask()
        comCls1.PutIni("DEF", "横", TextWmoji.Text, "")
        comCls1.PutIni("DEF", "縦", TextHmoji.Text, "")
        comCls1.PutIni("DEF", "改行", txt改行.Text, "")
        comCls1.PutIni("DEF", "改項", txt改項.Text, "")
        comCls1.PutIni("DEF", "無視", txtMusi.Text, "")
        comCls1.PutIni("DEF", "行無視", txtLineMusi.Text, "")
        comCls1.PutIni("DEF", "リセット", txt改項check.Text, "")
    End Sub
    ''' <summary>
    ''' Singleline lets . cross newlines, and the pattern is not anchored, so a match anywhere in
    ''' the line counts; "^;" would hit any line that starts with a semicolon.
    ''' </summary>
    Private Function checkRegHit(ByVal str As String, ByVal strTargetReg As String) As Boolean
        Dim isHit As Boolean = False
        Dim rMuch As System.Text.RegularExpressions.Match
        Dim reg As New System.Text.RegularExpressions.Regex( _
            strTargetReg, System.Text.RegularExpressions.RegexOptions.Singleline)
        rMuch = reg.Match(str)

        If rMuch.Success = True Then   '一致した場合
            isHit = True
        End If
        Return isHit
    End Function
    ''' <summary>
    ''' Patterns are separated by commas, so a pattern cannot itself contain a comma; one hit among
    ''' them is enough to skip the line.
    ''' </summary>
    Private Function checkLineMusi(ByVal str As String, ByVal strTargetReg As String) As Boolean
        Dim isHit As Boolean = False
        ' An empty entry, such as an empty field or a trailing comma, is no pattern and skips nothing.
        For Each strPattern As String In strTargetReg.Split(",")
            If strPattern <> "" AndAlso checkRegHit(str, strPattern) = True Then
                isHit = True
            Else
                '何もしない
            End If
        Next
        Return isHit
    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Button1.Enabled = False
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = 10
        ProgressBar1.Value = 0

        Label3.Text = "0"
        ' One more than the number of lines, and the worker reports 1 to the line count.
        ProgressBar1.Maximum = TextBox2.Lines.Length + 1
        Label4.Text = " / " & ProgressBar1.Maximum

        workerThread = New Threading.Thread(AddressOf CountUp) ' スレッドを作成
        ' A background thread does not keep the process alive after the form closes.
        workerThread.IsBackground = True
        workerThread.Start() ' スレッドを開始


    End Sub
    Private Sub CountUp()
        Dim setProgress As New SetProgressValueDelegate(AddressOf SetProgressValue)
        Dim threadCompleted As New ThreadCompletedDelegate(AddressOf Me.ThreadCompleted)
        Button1_Click_shori(setProgress)
        ' The handler below catches errors, so this call is still reached and the button is
        ' re-enabled after a failed run.
        Me.Invoke(threadCompleted)
    End Sub
    Private Sub SetProgressValue(ByVal num As Integer)
        ProgressBar1.Value = num
        Label3.Text = num.ToString

    End Sub
    Private Sub ThreadCompleted()
        Label3.Text = "完了しました。"
        Button1.Enabled = True
    End Sub
    Private Sub Button1_Click_shori(ByRef setProgress As SetProgressValueDelegate)
        On Error GoTo errproc
        Dim intCnt As Integer = 0
        ResetStart()
        OnUiThread(TextBox1, Function(txt) txt.Text).Replace(vbLf, "")
        ' The same lines that ProgressBar1.Maximum counts, whether they end in CRLF, CR or LF.
        For Each Line As String In OnUiThread(TextBox2, Function(txt) txt.Lines)
            intCnt += 1

            ' Progress is reported before a line is filtered, so skipped lines count too.
            Me.Invoke(setProgress, intCnt)

            Line = Line.Replace(vbLf, "")
            ' The ignore patterns and the other settings are re-read through Invoke for every
            ' line, so edits made during a run take effect on later lines.
            If checkLineMusi(Line, OnUiThread(txtLineMusi, Function(txt) txt.Text)) = True Then
                Continue For
            Else
                ' An empty entry removes nothing (String.Replace throws on an empty search string).
                For Each Musi As String In OnUiThread(txtMusi, Function(txt) txt.Text).Split(",")
                    If Musi <> "" Then Line = Line.Replace(Musi, "")
                Next

                If Line.Length = 0 Then
                Else
                    ' An empty reset marker marks nothing.
                    Dim strCheck As String = OnUiThread(txt改項check, Function(txt) txt.Text)
                    If strCheck <> "" AndAlso Line.IndexOf(strCheck) <> -1 Then
                        ' Only parentheses and square brackets are escaped; other regex
                        ' metacharacters in the marker keep their regex meaning.
                        Dim strCheckList As String = _
                            strCheck.Replace("(", "\(").Replace(")", "\)").Replace("[", "\[").Replace("]", "\]")
                        ' Each match ends at a marker and group 1 holds the text before it; with
                        ' marker "#", "AB#CD#EF" gives "AB" and "CD", each closing its own page in
                        ' SetTextRegPCM.
                        Dim collect As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(Line, "(.*?)" & strCheckList)
                        For Each M As System.Text.RegularExpressions.Match In collect
                            SetTextRegPCM(M.Groups.Item(1).Value)
                        Next

                        ' Makes the text after the last marker count from an empty page.
                        intCrrentCnt = 0
                        ' Matches only a non-empty tail after the last marker: "EF" in the example
                        ' above, and nothing when the line ends with the marker.
                        collect = System.Text.RegularExpressions.Regex.Matches(Line, strCheckList & "((?:(?!" & strCheckList & ").)+)$")
                        For Each M As System.Text.RegularExpressions.Match In collect
                            If M.Groups.Item(1).Value <> "" Then
                                SetTextReg(M.Groups.Item(1).Value)

                            End If
                        Next
                    Else
                        SetTextReg(Line)

                    End If
                End If
            End If
        Next
' Any error raised in the loop or the methods it calls lands here and skips all remaining lines.
errproc:
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " " & Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Always ends the page after the segment. If the segment does not fit in what is left, a bare
    ''' page marker comes first; if it is larger than a whole page, the error template is written in
    ''' its place. An empty segment still counts as one row.
    ''' </summary>
    Private Sub SetTextRegPCM(ByVal strTargetL As String)
        Dim intMojiSu As Integer = GetMojiSu(strTargetL)

        If intCrrentCnt + intMojiSu > intGokei Then
            intCrrentCnt = 0
            SetText(1, TextBox1, textReplace(type_A.改項, "") + strBr)

            If intMojiSu > intGokei Then
                ' Placeholders: %Length% is the segment's length, %Goukei% the capacity, %PCM% the
                ' page marker, %HONBUN% the segment and %N% a CRLF.
                Dim strErr As String = strErrBun.Replace("%Length%", strTargetL.Length) _
                    .Replace("%Goukei%", intGokei) _
                    .Replace("%PCM%", textReplace(type_A.改項, "")) _
                    .Replace("%HONBUN%", strTargetL) _
                    .Replace("%N%", strBr) _
                    + strBr

                SetText(1, TextBox1, strErr)
            Else
                intCrrentCnt = 0
                SetText(1, TextBox1, textReplace(type_A.改項, strTargetL) + strBr)

            End If
        Else
            intCrrentCnt = 0
            SetText(1, TextBox1, textReplace(type_A.改項, strTargetL) + strBr)
        End If
    End Sub
    ''' <summary>
    ''' With capacity 100 and 80 used, a 40-character segment overflows: a bare page marker is
    ''' written and the page restarts at 40. A 20-character segment fills the page exactly, so it
    ''' gets the page marker and the count returns to 0. A 10-character one adds up to 90 and gets
    ''' the line marker.
    ''' </summary>
    Private Sub SetTextReg(ByVal strTargetL As String)
        Dim intMojiSu As Integer = GetMojiSu(strTargetL)

        If intCrrentCnt + intMojiSu > intGokei Then
            intCrrentCnt = 0
            SetText(1, TextBox1, textReplace(type_A.改項, "") + strBr)

            If intMojiSu > intGokei Then
                Dim strErr As String = strErrBun.Replace("%Length%", strTargetL.Length) _
                    .Replace("%Goukei%", intGokei) _
                    .Replace("%PCM%", textReplace(type_A.改項, "")) _
                    .Replace("%HONBUN%", strTargetL) _
                    .Replace("%N%", strBr) _
                    + strBr

                SetText(1, TextBox1, strErr)
            Else
                intCrrentCnt += intMojiSu
                SetText(1, TextBox1, textReplace(type_A.改行, strTargetL) + strBr)
            End If

        ElseIf intCrrentCnt + intMojiSu = intGokei Then
            intCrrentCnt = 0

            SetText(1, TextBox1, textReplace(type_A.改項, strTargetL) + strBr)
        Else
            intCrrentCnt += intMojiSu
            SetText(1, TextBox1, textReplace(type_A.改行, strTargetL) + strBr)

        End If
    End Sub
    ''' <summary>
    ''' Works like SetTextReg except that an exact fit and an overflow both take the page-marker
    ''' branch of the ElseIf, and the oversize message is a fixed text rather than the template.
    ''' </summary>
    Private Sub SetTextRegSS(ByVal strTargetL As String, ByVal intTpye As Integer)
        Dim intMojiSu As Integer = GetMojiSu(strTargetL)

        If intCrrentCnt + intMojiSu > intGokei Then
            SetText(1, TextBox1, textReplace(type_A.改項, "") + strBr)
            intCrrentCnt = 0

            If intMojiSu > intGokei Then
                Dim strErr As String = textReplace(type_A.改項, "") _
                    & "★★★★要修正行：★文字数：" _
                    & strTargetL.Length _
                    & "★制限数：" _
                    & intGokei _
                    & "★★★★" _
                    & strTargetL _
                    & textReplace(type_A.改項, "") _
                    & strBr
                TextBox1.Text += strErr
            Else
                intCrrentCnt += intMojiSu
                SetText(1, TextBox1, textReplace(type_A.改行, strTargetL) + strBr)
            End If

        ElseIf ((intCrrentCnt + intMojiSu) >= intGokei) Then
            intCrrentCnt = 0
            SetText(1, TextBox1, textReplace(type_A.改項, strTargetL) + strBr)
        Else
            intCrrentCnt += intMojiSu
            SetText(1, TextBox1, textReplace(type_A.改行, strTargetL) + strBr)

        End If
    End Sub
    ''' <summary>
    ''' In both cases the whole input is replaced using the text box's contents as the replacement
    ''' pattern, so $1 there stands for the input; for empty input, only the marker text is
    ''' produced.
    ''' </summary>
    Private Function textReplace(ByVal intType As Integer, ByVal Input As String, Optional ByVal Target As String = "", Optional ByVal Rep As String = "") As String
        Dim output As String = ""
        Dim reOps As Text.RegularExpressions.RegexOptions
        reOps = System.Text.RegularExpressions.RegexOptions.Singleline

        Select Case intType
            Case type_A.改行
                Target = regTargetForAll
                Rep = OnUiThread(txt改行, Function(txt) txt.Text)
            Case type_A.改項
                Target = regTargetForAll
                Rep = OnUiThread(txt改項, Function(txt) txt.Text)
        End Select


        output = System.Text.RegularExpressions.Regex.Replace(Input, Target, Rep, reOps)
        ' A literal backslash followed by n becomes CRLF, both in the marker text and in the input
        ' itself.
        output = output.Replace("\n", strBr)

        Return output
    End Function
    ''' <summary>
    ''' Rounds the length up to whole rows: with width 20, 45 characters give 3 rows, so 60; empty
    ''' text still takes one row, 20.
    ''' </summary>
    Private Function GetMojiSu(ByVal str As String) As Integer
        str = str.Replace(vbLf, "")
        Dim intGyousu As Integer = str.Length \ intWmoji
        If str.Length Mod intWmoji <> 0 Then
            intGyousu = intGyousu + 1
        End If

        Dim output As Integer = intGyousu * intWmoji
        If output = 0 Then
            output = intWmoji
        End If
        Return output
    End Function
    ''' <summary>
    ''' Fills a table with one row per match, skipping matches whose first group is empty; a pattern
    ''' with no first group gives empty values, so every match is skipped.
    ''' </summary>
    Private Sub Reg(ByVal strTarget As String, ByVal strRegTarget As String)
        ''NKFやReplaceでは取り出せない形式。正規表現で取り出す
        Dim rMuch As System.Text.RegularExpressions.Match
        ''正規表現オプション
        Dim reOps As System.Text.RegularExpressions.RegexOptions = _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase Or _
            System.Text.RegularExpressions.RegexOptions.Multiline
        Dim reg As New System.Text.RegularExpressions.Regex( _
            strRegTarget, reOps)

        Dim params As String()
        ReDim Preserve params(0)
        Dim index As Integer = 0

        ' データテーブル 
        Dim tb As New DataTable()

        rMuch = reg.Match(strTarget)
        index = 0
        tb.Columns.Add()

        Do While rMuch.Success   '一致した場合
            If rMuch.Groups.Item(1).Value.ToString = "" Then
                rMuch = rMuch.NextMatch()
                Continue Do
            End If
            tb.Rows.Add()

            For j As Integer = 0 To rMuch.Groups.Count - 1
                ' Columns are added as needed, so the table ends up with one column per group,
                ' column 0 holding the whole match.
                If j >= tb.Columns.Count Then
                    tb.Columns.Add()
                End If
                tb.Rows(index)(j) = rMuch.Groups(j).Value.ToString()

            Next
            index = index + 1

            rMuch = rMuch.NextMatch()
        Loop

    End Sub


    ''' <summary>
    ''' Also handles btnOutFile, so saving a file copies the text to the clipboard as well.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click, btnOutFile.Click
        Dim s As String = TextBox1.Text
        ' CRLF and a lone CR both become CRLF, and any other LF is dropped.
        s = s.Replace(vbLf, "").Replace(vbCr, strBr)

        ' Clipboard.SetText throws on an empty string, so nothing is copied then.
        If s.Length = 0 Then
        Else
            Clipboard.SetText(s)
        End If

    End Sub
    Private Sub btnOutFile_Click(sender As Object, e As EventArgs) Handles btnOutFile.Click
        '「Shift JIS」で書き込む
        On Error GoTo errproc

        Dim fileName As String = fileDialog()
        If fileName Is Nothing Then
            Exit Sub
        End If

        ' Overwrites any existing file; the text is written as it is, with no newline conversion.
        Dim fileOutSJis As New System.IO.StreamWriter(fileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
        fileOutSJis.Write(TextBox1.Text)
        fileOutSJis.Close()

errproc:
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " " & Err.Description)
        End If
        ' Also runs after an error, since the handler falls through to here.
        If fileOutSJis IsNot Nothing Then
            fileOutSJis.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns the chosen path, or Nothing on cancel, which is what btnOutFile_Click checks for.
    ''' </summary>
    Private Function fileDialog() 'As String
        Dim sfd As New SaveFileDialog()

        'OKボタンがクリックされたとき、選択されたファイル名を表示する
            'タイトルを設定する
            sfd.Title = "保存ダイアログ"
            'デフォルトのファイル名を指定する
            sfd.FileName = "kag_kas_シナリオ編集.txt"
            'ファイルフィルタを設定する
            sfd.Filter = _
                "テキスト ファイル|*.txt;*.log|すべてのファイル|*.*"
            'ファイルフィルタのインデックスを指定する
            sfd.FilterIndex = 1
            'ダイアログボックスを閉じる前に現在のディレクトリを復元するようにする
            sfd.RestoreDirectory = True
            'ヘルプボタンを表示する
            sfd.ShowHelp = True
            '存在しないファイルの名前が指定されたとき警告を表示する
            sfd.CreatePrompt = True

            If sfd.ShowDialog() = DialogResult.OK Then
                'ShowDialogメソッドが戻ってからメッセージを表示する
                MessageBox.Show(sfd.FileName)
            Return sfd.FileName

        Else
            sfd.Dispose()
            Return Nothing
        End If
    End Function
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown, TextBox2.KeyDown

        ' Ctrl+A selects all the text in either the output or the input box.
        If e.KeyCode = Keys.A AndAlso e.Control = True Then
            Dim txtn As TextBox = DirectCast(sender, TextBox)
            txtn.SelectAll()
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        TextBox1.Visible = True
    End Sub
End Class
