'起動 (試用・ライセンスのダイアログ frmKaniPass) と終了
Public Class TestKaniPass

    ''' <summary>
    ''' Put_Ini clears FirstDay, so this counts as the first run: 7 days left and the trial suffix
    ''' in the title. Afterwards FirstDay holds today's date as yyyy/MM/dd.
    ''' </summary>
    <Fact>
    Public Sub FirstStart_InTrial_OpensMainWithTrialTitle()
        Put_Ini(ORCA_PORT)
        Using dlgAnswer As New DialogAnswer("試用")
            Dim frmTest As frmMain = Open_Main()
            Assert.EndsWith(" - 試用中", frmTest.Text)
            Assert.Contains("残り 7 日", dlgAnswer.lstSeen(0))
            frmTest.Close()
        End Using
        Dim strV As New System.Text.StringBuilder(256)
        basNetKyoutuu.GetPrivateProfileString("KaniPass", "FirstDay", "", strV, strV.Capacity, Get_IniFile())
        Assert.Equal(Date.Today.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture), strV.ToString())
    End Sub

    <Fact>
    Public Sub TrialOver_CannotTry_PasswordRefused_LeavesNoEnvironment()
        Put_Ini(ORCA_PORT)
        ' With FirstDay 8 days back and 7 trial days, -1 days remain, so the trial button is
        ' disabled. Register is pressed with an empty password, the refusal gets OK, and 閉じる
        ' closes the dialog without a button, leaving -1.
        basNetKyoutuu.WritePrivateProfileString("KaniPass", "FirstDay", Date.Today.AddDays(-8).ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture), Get_IniFile())
        Using dlgAnswer As New DialogAnswer("登録", "OK", "閉じる")
            Using frmPass As New frmKaniPass
                frmPass.ShowDialog()
            End Using
            Assert.Contains("試用(&T)(無効)", dlgAnswer.lstSeen(0))
            Assert.StartsWith("登録|", dlgAnswer.lstSeen(1))
        End Using
        Assert.Equal(-1, basKaniPass.intUserComplet)
        ' Restores the INI so the old FirstDay does not reach later tests.
        Put_Ini(ORCA_PORT)
    End Sub

    ''' <summary>
    ''' Each Open_Main shows the trial dialog again, hence the two 試用 answers.
    ''' </summary>
    <Fact>
    Public Sub EndButton_And_FileMenuEnd_CloseMain()
        Put_Ini(ORCA_PORT)
        Using dlgAnswer As New DialogAnswer("試用", "試用")
            Dim frmTest As frmMain = Open_Main()
            frmTest.cmdEnd.PerformClick()
            Assert.True(frmTest.IsDisposed)
            frmTest = Open_Main()
            frmTest.mnuFileEnd.PerformClick()
            Assert.True(frmTest.IsDisposed)
        End Using
    End Sub

End Class
