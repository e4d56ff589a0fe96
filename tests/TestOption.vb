'オプション (匿名モード) とCSV出力
Public Class TestOption

    ''' <summary>
    ''' Ticks chkTokumei in the option dialog, then searches. The first row comes back masked, with
    ''' patient number 00001 shown as 000XX and the names replaced by 〇 after their first
    ''' characters.
    ''' </summary>
    <Fact>
    Public Sub AnonymousMode_SetByOption_MasksNextSearch_AndIsSaved()
        Put_Ini(ORCA_PORT)
        Using dlgAnswer As New DialogAnswer("試用", "OK")
            Dim frmTest As frmMain = Open_Main()
            dlgAnswer.Input("chkTokumei", "True")
            frmTest.mnuToolOption.PerformClick()
            Search(frmTest, #10/1/2025#, #10/31/2025#, "")
            Assert.StartsWith("000XX,山〇〇〇〇,ヤマダ〇〇〇〇,男,2025/10,", Get_Row(frmTest, 0))
            frmTest.Close()
        End Using
        ' Clears the flag in memory and reloads it from the INI to prove "1" was saved, then
        ' resets it for later tests.
        basORCA_Syokuji_Count.strTokumeiMode = "0"
        basORCA_Syokuji_Count.Get_Sys()
        Assert.Equal("1", basORCA_Syokuji_Count.strTokumeiMode)
        basORCA_Syokuji_Count.strTokumeiMode = "0"
    End Sub

    ''' <summary>
    ''' Deletes old export files first so that exactly one matching CSV exists afterwards. The
    ''' answers are trial, Save in the file dialog, and OK on the completion message, which is the
    ''' third dialog seen.
    ''' </summary>
    <Fact>
    Public Sub CsvOutput_WritesHeadersAndCells_LineForLine()
        Dim frmTest As frmMain
        Dim strFile As String

        Put_Ini(ORCA_PORT)
        For Each strFile In System.IO.Directory.GetFiles(basNetKyoutuu.Get_AppPath(), "*食事詳細集計-*.csv")
            System.IO.File.Delete(strFile)
        Next
        Using dlgAnswer As New DialogAnswer("試用", "Save", "OK")
            frmTest = Open_Main()
            Search(frmTest, #10/1/2025#, #11/30/2025#, "")
            frmTest.cmdOUT.PerformClick()
            Assert.StartsWith("保存完了|", dlgAnswer.lstSeen(2))
        End Using

        strFile = System.IO.Directory.GetFiles(basNetKyoutuu.Get_AppPath(), "*食事詳細集計-*.csv").Single()
        ' Reads the file back as Shift_JIS, the encoding DGV2CSV writes. There are 7 lines: the
        ' header, five result rows and the total row, and each data line must equal Get_Row for
        ' the same grid row.
        Dim aryLine() As String = System.IO.File.ReadAllLines(strFile, System.Text.Encoding.GetEncoding("shift_jis"))
        System.IO.File.Delete(strFile)
        Assert.Equal(7, aryLine.Length)
        Assert.StartsWith("患者番号,氏名,フリガナ,性別,診療月,朝　計,朝　無し,", aryLine(0))
        For intRow As Integer = 0 To 5
            Assert.Equal(Get_Row(frmTest, intRow), aryLine(intRow + 1))
        Next

        '書けない場所には -1
        Assert.Equal(-1, basDataGridView2CSVFile.DGV2CSV(frmTest.dgvData, "/nonexistent-folder/x.csv"))
        frmTest.Close()
    End Sub

End Class
