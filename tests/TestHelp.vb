'ヘルプメニュー: バージョン情報・バージョンアップ確認・マニュアル
Public Class TestHelp

    ''' <summary>
    ''' Copies manual.pdf beside the program before frmMain opens, then checks that the manual menu
    ''' is enabled. The About dialog is answered second, after the trial dialog, so its text is
    ''' lstSeen(1).
    ''' </summary>
    <Fact>
    Public Sub About_ShowsTitleAndVersion_Manual_EnabledBesideProgram()
        Put_Ini(ORCA_PORT)
        System.IO.File.Copy(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "manual.pdf"), basNetKyoutuu.Get_AppPath() & "\manual.pdf", True)
        Using dlgAnswer As New DialogAnswer("試用", "OK")
            Dim frmTest As frmMain = Open_Main()
            Assert.True(frmTest.mnuHelpManual.Enabled)
            frmTest.mnuHelpAbout.PerformClick()
            Assert.Contains("ORCA 食事詳細集計,バージョン 1.0.0.0,", dlgAnswer.lstSeen(1))
            frmTest.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Runs three checks against a local HttpListener: a newer version gets the Yes/No prompt
    ''' (answered No), an equal version gets the OK message, and a stopped listener makes
    ''' Auto_Update return -1.
    ''' </summary>
    <Fact>
    Public Sub VersionCheck_Newer_Same_Unreached()
        Using lsnPage As New System.Net.HttpListener
            lsnPage.Prefixes.Add("http://127.0.0.1:54380/")
            lsnPage.Start()
            basAutoUpdate.strUpdateURL = "http://127.0.0.1:54380/update/ORCA_Syokuji_Count.html"
            Using dlgAnswer As New DialogAnswer("No", "OK", "OK")
                Serve_Page(lsnPage, "<p>最新バージョン Version 1.2.0.0</p>")
                Assert.Equal(0, basAutoUpdate.Auto_Update())
                Assert.EndsWith("|Yes,No", dlgAnswer.lstSeen(0))

                Serve_Page(lsnPage, "<p>最新バージョン Version 1.0.0.0</p>")
                Assert.Equal(0, basAutoUpdate.Auto_Update())
                Assert.EndsWith("|OK", dlgAnswer.lstSeen(1))

                lsnPage.Stop()
                Assert.Equal(-1, basAutoUpdate.Auto_Update())
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' GetContext blocks until a request arrives, so it runs on a worker task while Auto_Update
    ''' downloads on the test thread.
    ''' </summary>
    Private Sub Serve_Page(ByVal lsnPage As System.Net.HttpListener, ByVal strHtml As String)
        '次の要求に1度だけ答える
        Threading.Tasks.Task.Run(Sub()
                                     Dim ctxPage As System.Net.HttpListenerContext = lsnPage.GetContext()
                                     Dim bytPage() As Byte = System.Text.Encoding.UTF8.GetBytes(strHtml)
                                     ctxPage.Response.OutputStream.Write(bytPage, 0, bytPage.Length)
                                     ctxPage.Response.Close()
                                 End Sub)
    End Sub

End Class
