''' <summary>
''' Option dialog for anonymous mode. The check box shows whether
''' basORCA_Syokuji_Count.strTokumeiMode is "1", and any other value leaves it unchecked. OK stores
''' "1" or "0" and calls Put_Sys; Cancel leaves both unchanged.
''' </summary>
Public Class frmOption

    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '現在の設定を表示
        chkTokumei.Checked = (basORCA_Syokuji_Count.strTokumeiMode = "1")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        '設定を保存
        Try
            If chkTokumei.Checked = True Then
                basORCA_Syokuji_Count.strTokumeiMode = "1"
            Else
                basORCA_Syokuji_Count.strTokumeiMode = "0"
            End If
            basORCA_Syokuji_Count.Put_Sys()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
