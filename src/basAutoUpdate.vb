''' <summary>
''' Checks for a newer release by downloading the page at strUpdateURL, taking the first "Version"
''' number on it and comparing that with the running assembly's version. strUpdateURL must be set
''' before Auto_Update runs, and the same URL is opened when the user accepts the update. The
''' function returns -1 only when the download or the version parse fails, and 0 otherwise.
''' </summary>
Module basAutoUpdate
    'バージョンアップ確認

    Public strUpdateURL As String = ""

    Public Function Auto_Update() As Integer
        'strUpdateURL のページに書かれた最新バージョンとこのプログラムのバージョンを比べる
        Dim strPage As String
        Dim mtVer As System.Text.RegularExpressions.Match
        Dim verNew As Version
        Dim verNow As Version = My.Application.Info.Version

        Try
            Using wcUpdate As New System.Net.WebClient
                wcUpdate.Encoding = System.Text.Encoding.UTF8
                strPage = wcUpdate.DownloadString(strUpdateURL)
            End Using

            mtVer = System.Text.RegularExpressions.Regex.Match(strPage, "Version\s*([0-9]+(\.[0-9]+){1,3})", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            verNew = New Version(mtVer.Groups(1).Value)
        Catch ex As Exception
            MessageBox.Show("バージョンアップ情報を取得できません。" + vbCrLf + ex.Message, "バージョンアップ確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End Try

        If verNew > verNow Then
            If MessageBox.Show("新しいバージョン " + verNew.ToString + " があります。(現在 " + verNow.ToString + ")" + vbCrLf + "ダウンロードページを開きますか？", "バージョンアップ確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Try
                    Process.Start(strUpdateURL)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
        Else
            MessageBox.Show("最新版です。(バージョン " + verNow.ToString + ")", "バージョンアップ確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Return 0
    End Function

End Module
