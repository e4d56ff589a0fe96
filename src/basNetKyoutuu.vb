''' <summary>
''' Shared helpers that locate the program and read the command line, plus managed INI readers and
''' writers that take the same arguments as the Windows profile API. Callers build the INI path as
''' Get_AppPath() &amp; "\" &amp; Get_AppExeName2() &amp; ".ini". Both INI functions re-read the
''' whole file on every call, and the writer rewrites all of it. Section and key names are trimmed
''' and compared case-insensitively.
''' </summary>
Module basNetKyoutuu
    '共通モジュール

    '起動時のコマンドライン
    Public strStartUpCommand As String = ""

    ''' <summary>
    ''' Uses the assembly name, not the file name on disk.
    ''' </summary>
    Public Function Get_AppExeName2() As String
        'プログラムのファイル名 (拡張子なし)
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
    End Function

    Public Function Get_AppPath() As String
        'プログラムのフォルダ (最後の区切り文字なし)
        Return System.Windows.Forms.Application.StartupPath.TrimEnd("\"c, "/"c)
    End Function

    Public Function Get_AppPath2() As String
        'プログラムのフォルダ (最後の区切り文字なし)
        Return Get_AppPath()
    End Function

    Public Function Get_CommandLine() As String
        'コマンドライン引数 (プログラム名を除く)
        Dim aryArg() As String = Environment.GetCommandLineArgs()
        ' Element 0 is the program path, so the join starts at index 1. With no arguments the
        ' count is 0 and the result is an empty string.
        Return String.Join(" ", aryArg, 1, aryArg.Length - 1)
    End Function

    ''' <summary>
    ''' Scans lines from the top. A [name] line switches the current section, and the first
    ''' key=value in a matching section wins, so later duplicates are ignored. Lines with no '=', or
    ''' with '=' as their first character, never match.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal strSection As String, ByVal strKey As String, ByVal strDefault As String, ByVal strRet As System.Text.StringBuilder, ByVal intSize As Integer, ByVal strFile As String) As Integer
        'INIファイルから値を読む (ファイル・セクション・キーが無い時は既定値)
        Dim strValue As String = strDefault
        Dim strNowSection As String = ""
        Dim intPos As Integer

        If System.IO.File.Exists(strFile) Then
            For Each strLine As String In System.IO.File.ReadAllLines(strFile)
                strLine = strLine.Trim()
                intPos = strLine.IndexOf("=")
                If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                    strNowSection = strLine.Substring(1, strLine.Length - 2).Trim()
                ElseIf String.Compare(strNowSection, strSection, True) = 0 AndAlso intPos > 0 AndAlso String.Compare(strLine.Substring(0, intPos).Trim(), strKey, True) = 0 Then
                    strValue = strLine.Substring(intPos + 1).Trim()
                    Exit For
                End If
            Next
        End If

        ' Keeps at most intSize-1 characters, for example 255 when the capacity is 256, and
        ' returns that kept length.
        If strValue.Length > intSize - 1 Then strValue = strValue.Substring(0, intSize - 1)
        ' Clears what an earlier call left in the builder, because callers reuse one StringBuilder
        ' for several keys.
        strRet.Length = 0
        strRet.Append(strValue)
        Return strValue.Length
    End Function

    ''' <summary>
    ''' Replaces the first matching key and writes the file at once. Otherwise the new line goes
    ''' after the last non-blank line seen in a matching section (or right under its header), or a
    ''' new section is appended when none exists. The function returns 1, and file errors propagate.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal strSection As String, ByVal strKey As String, ByVal strValue As String, ByVal strFile As String) As Integer
        'INIファイルに値を書く (ファイル・セクションが無い時は作る)
        Dim lstLine As New List(Of String)
        Dim strNowSection As String = ""
        Dim intInsert As Integer = -1
        Dim intPos As Integer
        Dim strLine As String

        If System.IO.File.Exists(strFile) Then lstLine.AddRange(System.IO.File.ReadAllLines(strFile))

        For intCnt As Integer = 0 To lstLine.Count - 1
            strLine = lstLine(intCnt).Trim()
            intPos = strLine.IndexOf("=")
            If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                strNowSection = strLine.Substring(1, strLine.Length - 2).Trim()
                If String.Compare(strNowSection, strSection, True) = 0 Then intInsert = intCnt + 1
            ElseIf String.Compare(strNowSection, strSection, True) = 0 AndAlso intPos > 0 AndAlso String.Compare(strLine.Substring(0, intPos).Trim(), strKey, True) = 0 Then
                '既存のキーを置き換える
                lstLine(intCnt) = strKey & "=" & strValue
                System.IO.File.WriteAllLines(strFile, lstLine.ToArray())
                Return 1
            ElseIf String.Compare(strNowSection, strSection, True) = 0 AndAlso strLine.Length > 0 Then
                intInsert = intCnt + 1
            End If
        Next

        If intInsert < 0 Then
            lstLine.Add("[" & strSection & "]")
            lstLine.Add(strKey & "=" & strValue)
        Else
            lstLine.Insert(intInsert, strKey & "=" & strValue)
        End If
        System.IO.File.WriteAllLines(strFile, lstLine.ToArray())
        Return 1
    End Function

    Public Function Save_FileName(ByVal strFileName As String, ByVal strFolder As String, ByVal strFilter As String, ByVal strTitle As String) As String
        '保存ファイル名を選ばせる (キャンセル時は "")
        Using dlgSave As New SaveFileDialog
            dlgSave.FileName = strFileName
            dlgSave.InitialDirectory = strFolder
            dlgSave.Filter = strFilter
            dlgSave.Title = strTitle
            If dlgSave.ShowDialog() = DialogResult.OK Then
                Return dlgSave.FileName
            End If
        End Using
        Return ""
    End Function

    Public Function Convert_Tokumei(ByVal strText As String, ByVal intKeep As Integer, ByVal strMask As String) As String
        '匿名化 (先頭 intKeep 文字を残し、以降の各文字を strMask に置き換える)
        If strText.Length <= intKeep Then Return strText
        ' For example, "ABCDE" with intKeep 1 and mask "X" gives "AXXXX"; only the first character
        ' of strMask is used.
        Return strText.Substring(0, intKeep) & New String(strMask(0), strText.Length - intKeep)
    End Function

End Module
