''' <summary>
''' Trial and registration dialog. On load it shows the product ID and the remaining trial days, and
''' it enables the trial button only while days remain. Its result reaches other code through
''' basKaniPass.intUserComplet: trial sets 0, a password for which Check_Password returns 0 sets 1,
''' and closing any other way leaves -1.
''' </summary>
Public Class frmKaniPass

    Private Sub frmKaniPass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intNokori As Integer

        '閉じただけの時は環境なし
        basKaniPass.intUserComplet = -1

        Try
            lblProductID.Text = "製品ID：" + basKaniPass.strProductID1 + "-" + basKaniPass.strProductID2

            ' The first call writes the first-run date, so just opening this dialog starts the
            ' trial count.
            intNokori = basKaniPass.Get_FreeDayLeft()
            If intNokori > 0 Then
                lblFreeDay.Text = "試用期間は残り " + intNokori.ToString + " 日です。"
                cmdShiyou.Enabled = True
            Else
                lblFreeDay.Text = "試用期間が終了しました。パスワードを登録して下さい。"
                cmdShiyou.Enabled = False
            End If
        Catch ex As Exception
            ' Any exception also disables the trial button, leaving registration as the only way
            ' to a non-negative status.
            cmdShiyou.Enabled = False
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub cmdShiyou_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShiyou.Click
        '試用
        basKaniPass.intUserComplet = 0
        Me.Close()
    End Sub

    Private Sub cmdToroku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToroku.Click
        '登録
        If basPassCheck.Check_Password(basKaniPass.strProductID1 + basKaniPass.strProductID2, txtPass.Text) = 0 Then
            basKaniPass.intUserComplet = 1
            Me.Close()
        Else
            MessageBox.Show("パスワードが違います。", "登録", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub cmdMemberHP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMemberHP.Click
        'パスワード取得用の会員ページを開く
        Try
            Process.Start(basKaniPass.strMemberHP)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

End Class
