' Shared helpers for a Windows Forms program: a recursive control lookup by name, a random
' integer, conversion between absolute and relative paths through Uri, percent-style URL encoding
' and decoding, and INI reads and writes through the ANSI kernel32 profile functions. The shared
' fields derived from the application base directory supply the defaults. GetIni and PutIni fall
' back to pstrIniFilePath, and the path functions fall back to pstrCrrentPath. getSoutaiPath
' passes its result through UrlDecode to turn the escapes produced by MakeRelativeUri back into
' plain text.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Public Class comCls1
    '=================
    '外部変数の宣言
    '=================
    Public pstrOpenFilePath As String = ""

    '//////////////////////////////////////
    'APIの宣言
    '//////////////////////////////////////
    'INIファイルをセット
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" _
    (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
     <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    'INIファイルを読出し
    Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" _
    (<MarshalAs(UnmanagedType.LPStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, _
     <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, _
     ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer


    '//////////////////////////////////////
    '定数宣言
    '//////////////////////////////////////
    '-----INIファイル関連-----
    Public Shared pstrIniFilePath As String = AppDomain.CurrentDomain.BaseDirectory + "setting.ini"      'ファイル位置セット
    Public Shared pstrCrrentPath As String = AppDomain.CurrentDomain.BaseDirectory       '現在のプログラムパス
    ''' <summary>
    ''' Combined with the base directory, the same way setting.ini is located above.
    ''' </summary>
    Public Shared pstrTmpFilePath As String = Path.Combine(pstrCrrentPath, "tempData.dat")


    '=================
    '関数の宣言
    '=================
    '/////////////////////
    'Controlsを捜す
    '/////////////////////
    Public Shared Function FindControl(ByVal hParent As Control, ByVal stName As String) As Control
        '指定されたコントロールを検索する
        Dim aControl As Control
        ' Depth-first search: each child's descendants are searched before the child's own name is
        ' compared, so a matching descendant is returned ahead of its matching ancestor. Nothing
        ' is returned when no control in the tree matches.
        For Each aControl In hParent.Controls
            If aControl.HasChildren Then
                'このコントロールが子コントロールを持っているとき
                Dim c As Control
                c = FindControl(aControl, stName)
                If IsNothing(c) = False Then
                    Return c
                End If
            End If
            If aControl.Name = stName Then
                Return aControl
            End If
        Next aControl
        Return Nothing
    End Function
    '//////////////////////////////////////////
    'ランダム数
    '//////////////////////////////////////////
    Public Shared Function getRandom(ByVal intOver As Integer) As Long
        Dim vntMs As Date
        Dim varlngx As Long
        Dim vntMsint As Integer
        'ms判定
        vntMs = DateTime.Now

        vntMsint = vntMs.Millisecond
        'Systemタイマー起動;
        Randomize()
        '乱数発生器に与えるシート数決定簡易ルチン
        If Len(CStr(vntMsint)) > 3 Then
            varlngx = Right(CStr(vntMsint), 3)
        Else
            varlngx = vntMsint
        End If

        Dim varDummy As Long
        ' Discards varlngx + 1 values before the real draw, so the skip count depends on the
        ' current millisecond. For example, at 437 ms it discards 438 values.
        For i As Long = 0 To varlngx
            varDummy = Rnd()
        Next

        ' Yields 0 through intOver - 1. For example, with intOver = 6 and Rnd = 0.73, 4.38
        ' truncates to 4.
        Return Int(Rnd() * intOver)
    End Function
    '//////////////////////////////////////////
    '絶対パス相対パスから取得
    '//////////////////////////////////////////
    Public Shared Function GetAbsolutePath(Optional ByVal basePath As String = "", Optional ByVal relatePath As String = "") As String
        If basePath = "" Then
            basePath = pstrCrrentPath
        End If
        Dim baseUriStr As String
        baseUriStr = basePath
        If basePath.Length > 0 Then
            ' A trailing separator makes Uri treat the base as a folder. Without it, "C:\app" plus
            ' "data\x.txt" would resolve to "C:\data\x.txt" instead of "C:\app\data\x.txt".
            If basePath.Substring(basePath.Length - 1, 1) <> "\" AndAlso basePath.Substring(basePath.Length - 1, 1) <> "/" Then
                baseUriStr += "\"
            End If
        End If
        Dim baseUri As Uri = New Uri(baseUriStr)
        Dim relateUri As Uri = New Uri(baseUri, relatePath)
        ' LocalPath gives a Windows-style path with escapes such as %20 turned back into
        ' characters.
        Return relateUri.LocalPath
    End Function
    '//////////////////////////////////////////
    '相対パス作成
    '//////////////////////////////////////////
    Public Shared Function getSoutaiPath(Optional ByVal strCurrent As String = "", Optional ByVal strAbsPath As String = "") As String

        If strCurrent = "" Then
            strCurrent = pstrCrrentPath
        End If
        Dim strResult As String
        ' Unlike GetAbsolutePath, no separator is appended here, so a base without a trailing
        ' separator is resolved relative to its parent folder.
        Dim webPath As New Uri(strCurrent)
        ' A relative strAbsPath is resolved against the base first, while an absolute one is used
        ' as given.
        Dim netPath As New Uri(webPath, strAbsPath)

        strResult = webPath.MakeRelativeUri(netPath).OriginalString

        ' Only writes to the console; the returned value is unaffected.
        Console.WriteLine(webPath.MakeRelativeUri(netPath).ToString)

        ' MakeRelativeUri escapes characters and uses "/"; its original string keeps the escapes, which
        ' ToString would undo for non-ASCII text. For example, "sub%20dir/a.txt" becomes "sub dir\a.txt".
        strResult = UrlDecode(strResult, System.Text.Encoding.UTF8).Replace("/"c, "\"c)

        Return strResult

    End Function

    ''' <summary>
    ''' 文字列をURLエンコードする
    ''' </summary>
    ''' <param name="s">文字列</param>
    ''' <param name="enc">エンコード</param>
    ''' <returns>URLエンコードして数字・英字以外を%XXにした文字列</returns>
    Public Shared Function UrlEncode(ByVal s As String, ByVal enc As Encoding) As String
        Dim sb As New StringBuilder

        ' Works on the bytes of the chosen encoding, so a multibyte character becomes several %XX
        ' groups.
        For Each b As Byte In enc.GetBytes(s)
            If b = Asc(" "c) Then
                ' スペース(0x20)記号に対する特別対応: 「+」に変換
                sb.Append("+")
            ElseIf (b >= Asc("0"c) And b <= Asc("9"c)) OrElse _
                   (b >= Asc("A"c) And b <= Asc("Z"c)) OrElse _
                   (b >= Asc("a"c) And b <= Asc("z"c)) Then
                ' 0-9A-Za-z: 無加工。 0x30-0x39 41-5a 61-7a
                sb.Append(ChrW(b))
            Else
                ' For example, "/" is byte 0x2F and becomes "%2F".
                sb.Append("%" & b.ToString("X2"))
            End If
        Next

        Return sb.ToString
    End Function


    ''' <summary>
    ''' Reverses UrlEncode by collecting raw bytes and decoding them once with enc at the end, so
    ''' multibyte sequences split across several %XX groups are reassembled.
    ''' </summary>
    Public Shared Function UrlDecode(ByVal s As String, ByVal enc As Encoding) As String
        Dim i As Integer
        Dim buff() As Byte = {}
        Dim tmpchar As Char
        Dim tmpbyte As Byte

        For i = 0 To s.Length - 1
            tmpchar = s(i)

            If buff IsNot Nothing Then
                ' Grows the byte array by one slot per input token, and the slot just added is
                ' filled below.
                ReDim Preserve buff(buff.Length)
            Else
                ReDim Preserve buff(0)
            End If

            If CStr(tmpchar) = "%" Then
                ' Requires two hex digits after "%". For example, "%E3" gives byte 227. Advancing
                ' i by 2 makes the loop's Next land on the character after the digits.
                tmpbyte = CByte(Integer.Parse(s(i + 1).ToString() + s(i + 2).ToString(), System.Globalization.NumberStyles.HexNumber))
                buff(buff.Length - 1) = tmpbyte
                i = i + 2
            ElseIf CStr(tmpchar) = "+" Then
                tmpbyte = Asc(" "c)
                buff(buff.Length - 1) = tmpbyte
            Else
                ' A plain character contributes only the first byte of its encoding.
                tmpbyte = enc.GetBytes(CStr(tmpchar))(0)
                buff(buff.Length - 1) = tmpbyte
            End If
        Next

        Return enc.GetString(buff)

    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '機能名称   : INIファイルの文字列を取得
    '関数名     : Public Function GetIni(ApName, KeyName, Defaults, Filename) As String
    '関数説明   : INIファイルの文字列を取得する
    '戻り値　   :   取得した文字列
    '//////////////////////////////////////////////////////////////////////////////
    Public Shared Function GetIni(ByVal ApName As String, ByVal KeyName As String, _
                           ByVal Defaults As String, Optional ByVal Filename As String = "") As String

        Dim lngLen As Long
        Dim strBuff As String
        Dim vntWk As String
        ' An empty Filename means setting.ini in the program folder.
        If Filename = "" Then Filename = pstrIniFilePath
        '指定された情報をINIファイルから取得する
        strBuff = Space(255)
        ' The API copies the value, or Defaults when the key is absent, into the 255-space buffer
        ' and terminates it with a null character.
        lngLen = GetPrivateProfileString(ApName, KeyName, Defaults, strBuff, Len(strBuff), Filename)
        ' Keeps only the text before the first null character, dropping the terminator and the
        ' leftover padding.
        vntWk = Left(strBuff, InStr(strBuff, Chr(0)) - 1)

        GetIni = vntWk
    End Function


    '//////////////////////////////////////////////////////////////////////////////
    '機能名称   : INIファイルの文字列を書込む
    '関数名     : Public Sub PutIni(ApName, KeyName, Param, Filename)
    '関数説明   : INIファイルの文字列を書込む
    '戻り値　   :   なし
    '//////////////////////////////////////////////////////////////////////////////
    Public Shared Sub PutIni(ByVal ApName As String, ByVal KeyName As String, _
                           ByVal Param As String, Optional ByVal Filename As String = "")

        '指定された情報をINIファイルに書込む
        If Filename = "" Then Filename = pstrIniFilePath
        Dim myret As Integer
        ' The API creates the file, section or key when it is absent, and overwrites an existing
        ' key's value.
        myret = WritePrivateProfileString(ApName, KeyName, Param, Filename)

    End Sub


End Class
