''' <summary>
''' Editor for the connection settings. On load it copies basORCA's fields into the text boxes; OK
''' stores them back and writes them to the INI via Put_Sys_ORCA2. Cancel closes without touching
''' the fields or the file.
''' </summary>
Public Class frmORCASetting2_2

    Private Sub frmORCASetting2_2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '現在の設定を表示
        txtIPAddress.Text = basORCA.strORCAIPAddress
        txtPort.Text = basORCA.strORCAPort
        txtDBName.Text = basORCA.strORCADBName
        txtUser.Text = basORCA.strORCAUser
        txtPassword.Text = basORCA.strORCAPassword
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        '設定を保存
        Try
            basORCA.strORCAIPAddress = txtIPAddress.Text.Trim
            basORCA.strORCAPort = txtPort.Text.Trim
            basORCA.strORCADBName = txtDBName.Text.Trim
            basORCA.strORCAUser = txtUser.Text.Trim
            ' The password alone is not trimmed, so leading or trailing spaces in it are kept.
            basORCA.strORCAPassword = txtPassword.Text
            basORCA.Put_Sys_ORCA2()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
