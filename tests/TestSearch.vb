'ORCA設定・接続・診療科・検索 (stubs/orca-db の見本データ)
Public Class TestSearch

    ''' <summary>
    ''' Blanks the address so frmMain shows the settings dialog first. DialogAnswer fills address,
    ''' port and password, and after OK the combo lists the empty all-departments item plus two
    ''' departments. Reloading afterwards proves the address was saved.
    ''' </summary>
    <Fact>
    Public Sub FirstStart_AsksForSettings_ThenListsDepartments()
        Put_Ini(ORCA_PORT)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "IPAddress", "", Get_IniFile())
        Using dlgAnswer As New DialogAnswer("試用", "OK", "OK")
            dlgAnswer.Input("txtIPAddress", "127.0.0.1").Input("txtPort", ORCA_PORT).Input("txtPassword", "orca")
            Dim frmTest As frmMain = Open_Main()
            Assert.Equal(New String() {"", "01-内科", "02-外科"}, frmTest.cmbSKa.Items.Cast(Of String).ToArray())
            frmTest.Close()
        End Using
        basORCA.strORCAIPAddress = ""
        basORCA.Get_Sys_ORCA2()
        Assert.Equal("127.0.0.1", basORCA.strORCAIPAddress)
    End Sub

    ''' <summary>
    ''' Both settings dialogs get port 5555, because Input values stay in DialogAnswer for every
    ''' later dialog. The first is cancelled, so the INI keeps ORCA_PORT; the second gets OK, so it
    ''' then holds 5555.
    ''' </summary>
    <Fact>
    Public Sub ToolMenu_Settings_OkSaves_CancelKeeps()
        Put_Ini(ORCA_PORT)
        Using dlgAnswer As New DialogAnswer("試用", "キャンセル", "OK")
            Dim frmTest As frmMain = Open_Main()
            dlgAnswer.Input("txtPort", "5555")
            frmTest.mnuToolORCA.PerformClick()
            basORCA.Get_Sys_ORCA2()
            Assert.Equal(ORCA_PORT, basORCA.strORCAPort)
            frmTest.mnuToolORCA.PerformClick()
            basORCA.Get_Sys_ORCA2()
            Assert.Equal("5555", basORCA.strORCAPort)
            frmTest.Close()
        End Using
        Put_Ini(ORCA_PORT)
    End Sub

    ''' <summary>
    ''' Nothing listens on port 1, so the second dialog seen is an error message. The main window
    ''' still shows, with an empty department combo.
    ''' </summary>
    <Fact>
    Public Sub WrongPort_ShowsMessage_WindowStillOpens()
        Put_Ini("1")
        Using dlgAnswer As New DialogAnswer("試用", "OK")
            Dim frmTest As frmMain = Open_Main()
            Assert.True(frmTest.Visible)
            Assert.StartsWith("エラー|", dlgAnswer.lstSeen(1))
            Assert.Equal(0, frmTest.cmbSKa.Items.Count)
            frmTest.Close()
        End Using
        Put_Ini(ORCA_PORT)
    End Sub

    ''' <summary>
    ''' Searches October and November 2025 in all departments and expects one row per patient and
    ''' month plus a total row. In the total row 155 is 31 × 5, because each of the five rows has 31
    ''' in that column.
    ''' </summary>
    <Fact>
    Public Sub Search_AllDepartments_RowsPerPatientMonth_AndTotals()
        Put_Ini(ORCA_PORT)
        Using dlgAnswer As New DialogAnswer("試用")
            Dim frmTest As frmMain = Open_Main()
            Search(frmTest, #10/1/2025#, #11/30/2025#, "")
            Assert.Equal(6, frmTest.dgvData.Rows.Count)
            Assert.Equal("00001,山田 太郎,ヤマダ タロウ,男,2025/10,31,1,20,5,5,31,1,20,5,5,31,6,20,5,0", Get_Row(frmTest, 0))
            Assert.Equal("00001,山田 太郎,ヤマダ タロウ,男,2025/11,31,21,10,0,0,31,21,0,10,0,31,21,0,0,10", Get_Row(frmTest, 1))
            Assert.Equal("00012,佐藤 花子,サトウ ハナコ,女,2025/11,31,11,20,0,0,31,11,10,10,0,31,11,20,0,0", Get_Row(frmTest, 2))
            Assert.Equal(",,合計：5件,,,155,87,58,5,5,155,87,38,25,5,155,92,45,5,13", Get_Row(frmTest, 5))
            Assert.Equal("検索結果  5件", frmTest.GroupBox2.Text)
            frmTest.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Filtering on 02-外科 leaves two rows for patient 00103 plus the total. For November alone,
    ''' optKana and optDegit put the same three patients in different orders.
    ''' </summary>
    <Fact>
    Public Sub Search_Department_And_SortOrders()
        Put_Ini(ORCA_PORT)
        Using dlgAnswer As New DialogAnswer("試用")
            Dim frmTest As frmMain = Open_Main()
            Search(frmTest, #10/1/2025#, #11/30/2025#, "02-外科")
            Assert.Equal("00103,00103,合計：2件", Column0(frmTest))

            frmTest.optKana.Checked = True
            Search(frmTest, #11/1/2025#, #11/30/2025#, "")
            Assert.Equal("00012,00103,00001,合計：3件", Column0(frmTest))

            frmTest.optDegit.Checked = True
            Search(frmTest, #11/1/2025#, #11/30/2025#, "")
            Assert.Equal("00001,00103,00012,合計：3件", Column0(frmTest))
            frmTest.Close()
        End Using
    End Sub

    ''' <summary>
    ''' An empty month gives no rows at all, not even a total row, and the count label reads 0件. A
    ''' later search in the same window still fills the grid.
    ''' </summary>
    <Fact>
    Public Sub Search_EmptyMonth_ThenNextSearchFindsRows()
        Put_Ini(ORCA_PORT)
        Using dlgAnswer As New DialogAnswer("試用")
            Dim frmTest As frmMain = Open_Main()
            Search(frmTest, #1/1/2024#, #1/31/2024#, "")
            Assert.Equal(0, frmTest.dgvData.Rows.Count)
            Assert.Equal("検索結果  0件", frmTest.GroupBox2.Text)
            Search(frmTest, #10/1/2025#, #10/31/2025#, "")
            Assert.Equal(3, frmTest.dgvData.Rows.Count)
            frmTest.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Collects the patient numbers of every row except the last, then column 2 of the last row,
    ''' which holds the 合計 label.
    ''' </summary>
    Private Function Column0(ByVal frmTest As frmMain) As String
        '患者番号の列と合計行
        Dim lstCell As New List(Of String)
        For intRow As Integer = 0 To frmTest.dgvData.Rows.Count - 2
            lstCell.Add(Convert.ToString(frmTest.dgvData.Rows(intRow).Cells(0).Value))
        Next
        lstCell.Add(Convert.ToString(frmTest.dgvData.Rows(frmTest.dgvData.Rows.Count - 1).Cells(2).Value))
        Return String.Join(",", lstCell.ToArray())
    End Function

End Class
