Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports Npgsql

Public Class frmMain

    ''' <summary>
    ''' Closes the form, which has the same effect as the File menu's exit item.
    ''' </summary>
    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        '終了
        Me.Close()
    End Sub

    ''' <summary>
    ''' Exports the grid to a CSV file chosen by the user. It does nothing when the grid has no
    ''' rows, and any exception silently ends the handler.
    ''' </summary>
    Private Sub cmdOUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOUT.Click
        'ＣＳＶ出力
        Dim intRet As Integer
        Dim pCol As Integer
        pCol = 0
        Try

            'グリッドにデータがある
            If dgvData.Rows.Count > 0 Then

                ' Columns 5 to 19 hold the meal counts. Their format is switched from the grouped
                ' display format "#,##0" to "###0" so the exported values carry no thousands
                ' separators while the export runs.
                For pCol = 5 To 19
                    dgvData.Columns.Item(pCol).DefaultCellStyle.Format = "###0"
                Next

                'ＣＳＶ出力するファイル名を設定する
                Dim strFileName As String
                ' The name begins with a space and carries a timestamp. Because "hh" is the
                ' 12-hour clock, a save at 14:05:09 produces 020509 in the name.
                strFileName = " 食事詳細集計-" + DateTime.Now.ToString("yyyyMMdd-hhmmss") + ".csv"
                '日付をつけたファイル名を設定
                'ダイアログを表示してファイル名を入力させる
                Dim strRetFileName As String
                ' The suggested name and the application folder are passed as defaults to the save
                ' dialog, and the chosen path comes back. An empty result is treated as "no file
                ' chosen", and nothing is written.
                strRetFileName = basNetKyoutuu.Save_FileName(strFileName, basNetKyoutuu.Get_AppPath2(), "CSVファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*", "保存ファイル名")

                If strRetFileName.Length > 0 Then
                    'ファイル名が指定されている

                    'ＣＳＶファイルに出力する
                    intRet = basDataGridView2CSVFile.DGV2CSV(dgvData, strRetFileName)
                    ' DGV2CSV returns 0 on success. Any other value is reported as a failed save.
                    If intRet = 0 Then
                        MessageBox.Show(strRetFileName + "に保存しました。", "保存完了", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("保存できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If

            ' Restores the grouped format set by Set_Grid. This runs whether or not a file was
            ' written, and also when the grid was empty.
            For pCol = 5 To 19
                dgvData.Columns.Item(pCol).DefaultCellStyle.Format = "#,##0"
            Next

        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Builds one SELECT joining the inpatient account, patient info and patient number tables,
    ''' then hands it to Set_Data to fill the grid.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        'データ取得
        Dim intRet As Integer
        Dim strDay1, strDay2 As String

        Dim strSelectDate, strFromDate, strWhereDate As String
        Dim strWWSQLSort As String

        Dim strWhereTorokuKa, strWhereSeiban As String

        strWhereTorokuKa = ""
        strWhereSeiban = ""

        Dim aryStr() As String

        strWhereDate = ""
        ' Slashes are stripped from both picker texts so they compare as plain strings against
        ' sryym in the BETWEEN range. Both bounds are inclusive.
        strDay1 = txtSDay1.Text.Replace("/", "")
        strDay2 = txtSDay2.Text.Replace("/", "")


        'ＳＥＬＥＣＴ
        strSelectDate = "select ptnum,tbl_ptinf.kananame,tbl_ptinf.name,tbl_ptinf.sex,tbl_ptinf.birthday " _
                       + ",tbl_nyuinacct.*"

        strFromDate = " from tbl_nyuinacct" _
                        & " INNER JOIN tbl_ptinf ON tbl_nyuinacct.ptid=tbl_ptinf.ptid" _
                        & " INNER JOIN tbl_ptnum ON tbl_ptinf.ptid=tbl_ptnum.ptid"


        ' Only rows with zaiskbkbn '4' and a positive zaikaisu within the month range are read.
        strWhereDate = " where zaiskbkbn='4' AND zaikaisu>0 AND sryym Between '" + strDay1 + "' And '" + strDay2 + "'"

        ' The department combo text has the form "code-name". Only the part before the first "-"
        ' is used. An empty combo applies no department filter.
        If cmbSKa.Text.Length > 0 Then
            aryStr = cmbSKa.Text.Split("-")
            ' Single quotes in the code are doubled so the value stays inside its SQL string
            ' literal.
            strWhereDate = strWhereDate + " AND sryka='" + aryStr(0).Replace("'", "''") + "'"
        End If

        'チェックボックスでの抽出
        strWWSQLSort = ""

        ' Set_Data detects a new patient/month group only when ptnum or sryym differs from the
        ' previous row. Rows of one group must therefore arrive next to each other under whichever
        ' ordering is chosen here. With no option checked, no ORDER BY is added.
        If optCode.Checked = True Then
            strWWSQLSort = " order by ptnum"
        ElseIf optKana.Checked = True Then
            strWWSQLSort = " order by kananame"
        ElseIf optDegit.Checked = True Then
            ' Sorts on the last two characters of ptnum, then on the full number. For ptnum
            ' "12345", LENGTH is 5, so SUBSTR starts at 4 and yields "45".
            strWWSQLSort = " ORDER BY SUBSTR(ptnum,LENGTH(ptnum)-2+1,LENGTH(ptnum)),ptnum"
        End If

        ' strWhereTorokuKa and strWhereSeiban stay empty here, so they add nothing to the query.
        ' The return value is not used.
        intRet = Set_Data(strSelectDate _
                            & strFromDate _
                            & strWhereDate _
                            & strWhereTorokuKa _
                            & strWhereSeiban _
                            & strWWSQLSort)

    End Sub

    ''' <summary>
    ''' Startup sequence: pass-check dialog, command-line handling, licence state, settings and grid
    ''' setup, then the database connection and the department list. Later steps depend on the
    ''' earlier ones, so the order matters.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim intRet As Integer
        Dim strArg As String

        Try

            '簡単パスワード
            basKaniPass.intFreeDay = 7
            basKaniPass.strProductID1 = "ZX6"
            basKaniPass.strProductID2 = "0P"
            basKaniPass.intPassHoushiki = 1


            basKaniPass.strMemberHP = "http://www.vendor.example/pass/member_orca_syokuji_count.htm"

            ' Shown modally. The dialog's outcome is read afterwards through
            ' basKaniPass.intUserComplet.
            Dim frmKaniPass As New frmKaniPass
            frmKaniPass.ShowInTaskbar = False
            frmKaniPass.ShowDialog(Me)
            '破棄
            frmKaniPass.Dispose()

            ' When the command line contains "Debug55", both flags are set to 1 after the dialog
            ' has already run. The token is then removed, and only the remaining argument text is
            ' stored for the rest of the program.
            strArg = basNetKyoutuu.Get_CommandLine()
            If strArg.Length > 0 Then
                If strArg.IndexOf("Debug55") >= 0 Then
                    basKaniPass.intUserComplet = 1
                    basKaniPass.intDedbugMode = 1

                    strArg = strArg.Replace("Debug55", "").Trim
                End If
            End If

            basNetKyoutuu.strStartUpCommand = strArg

            ' A value of -1 ends the whole application at once. A value of 0 keeps it running with
            ' a trial marker added to the title. Any other value leaves the title unchanged.
            If basKaniPass.intUserComplet = -1 Then
                '環境が作成されていない
                End
            ElseIf basKaniPass.intUserComplet = 0 Then
                '試用中
                Me.Text = Me.Text + " - 試用中"
            End If

            'Sys.iniの取得
            intRet = basORCA_Syokuji_Count.Get_Sys()

            ' Builds the grid's 20 columns once at load. Set_Data and the CSV export both address
            ' the columns by index, so they rely on this having run.
            intRet = Set_Grid()

            intRet = basORCA.Get_Sys_ORCA2()

            ' The manual menu item is enabled only when manual.pdf exists in the application
            ' folder.
            mnuHelpManual.Enabled = System.IO.File.Exists(basNetKyoutuu.Get_AppPath + "\manual.pdf")

            ' With no server address configured, the settings dialog is shown first. This lets the
            ' connection string built next pick up whatever the user enters.
            If basORCA.strORCAIPAddress.Length = 0 Then
                MessageBox.Show("ORCAの接続設定を行って下さい。", "初回起動", MessageBoxButtons.OK, MessageBoxIcon.Information)
                frmORCASetting2_2.ShowDialog(Me)
            End If

            ' The connection and command objects live in basNpgsql and stay open for the life of
            ' the form. Execute_QueryNpgSQL in Set_Data works through this shared state.
            basNpgsql.strNpgsqlConnection = basNpgsql.Create_Connection_Npgsql2()
            basNpgsql.NpgsqlConn = New NpgsqlConnection(basNpgsql.strNpgsqlConnection)
            basNpgsql.NpgsqlCmd = New NpgsqlCommand

            basNpgsql.NpgsqlConn.Open()

            ' Both range pickers start at today, so an immediate search covers only the current
            ' month.
            Me.txtSDay1.Value = Date.Today
            Me.txtSDay2.Value = Date.Today

            ' The department combo is filled only when at least one department was read.
            basNpgsql.intORCAKaCount = basNpgsql.ORCA_Get_Ka_Data()
            If basNpgsql.intORCAKaCount > 0 Then
                '診療科コンボボックスにデータ追加
                intRet = basNpgsql.Add_Ka_Data2CombBox(cmbSKa)
            End If

        Catch ex As Exception

            ' A connection failure is recognised by text in the exception message. It is reported
            ' separately, and the shared open flag is cleared. Any other error shows its raw
            ' message.
            If ex.Message.IndexOf("接続の確立に失敗") > 0 Then
                MessageBox.Show("ORCAに接続できません。", "ORCA接続エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                basNpgsql.NpgsqlConnOpen = False
            Else
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End Try
    End Sub

    Private Sub mnuFileEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileEnd.Click
        Me.Close()
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        ' Each About, Option and settings dialog is a fresh instance, shown modally and disposed
        ' once it closes.
        Dim frmAbout2 As New frmAbout2

        frmAbout2.ShowInTaskbar = False
        frmAbout2.ShowDialog(Me)
        '破棄
        frmAbout2.Dispose()
    End Sub

    ''' <summary>
    ''' Process.Start opens the PDF with whatever application is associated with that file type.
    ''' </summary>
    Private Sub mnuHelpManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpManual.Click
        'オンラインマニュアル
        Process.Start(basNetKyoutuu.Get_AppPath2() + "\manual.pdf")
    End Sub

    Private Sub mnuHelpVerUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpVerUp.Click
        'バージョンアップ
        Dim intRet As Integer
        intRet = 0
        ' The URL must be set before Auto_Update runs, which reads it from the module.
        basAutoUpdate.strUpdateURL = "http://www.vendor.example/update/ORCA_Syokuji_Count.html"

        intRet = basAutoUpdate.Auto_Update
    End Sub

    Private Sub mnuToolOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolOption.Click
        Dim frmOption As New frmOption

        frmOption.ShowInTaskbar = False
        frmOption.ShowDialog(Me)
        '破棄
        frmOption.Dispose()
    End Sub

    Private Sub mnuToolORCA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolORCA.Click
        'ORCA接続設定
        Dim frmORCASetting2_2 As New frmORCASetting2_2

        frmORCASetting2_2.ShowInTaskbar = False
        frmORCASetting2_2.ShowDialog(Me)
        '破棄
        frmORCASetting2_2.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the query and groups consecutive rows by patient number and month. For each group it
    ''' sums per-day meal codes into morning, noon and evening counters, writes one grid row per
    ''' group, then appends a grand-total row. It returns 0 on success. On an exception it shows the
    ''' message and returns the last value set before the failure.
    ''' </summary>
    Private Function Set_Data(ByVal strWWSQL As String) As Integer
        'データ取得
        Dim intRet As Integer
        ' Each counter array has five slots. Slot 0 is the meal total, and slots 1 to 4 hold
        ' counts for day values 0 to 3. The slots map in order onto the 計, 無し, 食事, 特食 and 流動
        ' columns of each meal. The per-group arrays are reset at each group break, while the
        ' Goukei arrays accumulate over the whole result.
        Dim cntAsa() As Integer
        Dim cntHiru() As Integer
        Dim cntYuu() As Integer
        Dim cntAsaGoukei() As Integer
        Dim cntYuuGoukei() As Integer
        Dim cntHiruGoukei() As Integer
        Dim intSyokujiKbn As Integer
        Dim intKensu As Integer

        ' Cnt0 counts rows read, so the first row can seed the group key. Cnt1 is the index of the
        ' last grid row written.
        Dim Cnt0 As Integer '読み込みカウント
        Dim Cnt1 As Integer 'データグリッドのカウント
        Dim StrPtNum As String   '患者番号保存用
        Dim strName As String   '名前保存用領域
        Dim strKanaName As String   'フリガナ保存用領域
        Dim strSryym As String   '診療月保存用領域

        Dim strWork As String

        Dim intCnt As Integer

        Dim intRow As Integer
        Dim strSex As String

        Dim strColum As String

        strPtNum = ""
        strName = ""
        strKanaName = ""
        strSex = ""
        strSryym = ""

        intRet = 0
        Cnt0 = 0
        Cnt1 = 0
        intKensu = 0

        ReDim cntAsa(4)
        ReDim cntHiru(4)
        ReDim cntYuu(4)
        ReDim cntAsaGoukei(4)
        ReDim cntYuuGoukei(4)
        ReDim cntHiruGoukei(4)

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            '計設定
            For intCnt = 0 To 4
                cntAsa(intCnt) = 0
                cntHiru(intCnt) = 0
                cntYuu(intCnt) = 0
                cntAsaGoukei(intCnt) = 0
                cntYuuGoukei(intCnt) = 0
                cntHiruGoukei(intCnt) = 0
            Next

            'グリッドを削除
            With dgvData
                ' The grid is hidden while rows are removed one at a time from the front, which
                ' avoids redrawing after every removal.
                .Visible = False
                If .Rows.Count > 0 Then
                    For intRow = 1 To .Rows.Count
                        .Rows.RemoveAt(0)
                    Next
                End If
                .Visible = True
            End With

            'Sql実行
            intRet = basNpgsql.Execute_QueryNpgSQL(strWWSQL, 1)

            If basNpgsql.NpgsqlDataRdr IsNot Nothing AndAlso basNpgsql.NpgsqlDataRdr.HasRows = True Then
                ' Starting at -1 lets the first Rows.Add be addressed as index 0.
                Cnt1 = -1       'インデックス初期化
                Cnt0 = 0        'カウント初期化

                'グリッドを非表示にする
                dgvData.Visible = False

                Do While basNpgsql.NpgsqlDataRdr.Read()

                    Cnt0 = Cnt0 + 1

                    ' The first row seeds the current group's key and display values. Nothing is
                    ' written for it yet.
                    If Cnt0 = 1 Then
                        StrPtNum = basNpgsql.NpgsqlDataRdr("ptnum").ToString().Trim
                        strName = basNpgsql.NpgsqlDataRdr("name").ToString().Trim
                        strKanaName = basNpgsql.NpgsqlDataRdr("kananame").ToString().Trim
                        strSex = "男"
                        If basNpgsql.NpgsqlDataRdr("sex").ToString = "2" Then
                            strSex = "女"
                        End If

                        strSryym = basNpgsql.NpgsqlDataRdr("sryym").ToString().Trim
                    End If

                    ' The Then branch is empty on purpose: a row of the same group, or the first
                    ' row, only adds to the counters. A change in ptnum or sryym falls to Else.
                    ' There the finished group is written, the per-group counters are cleared, and
                    ' the key is taken from the current row before that row is counted.
                    If (StrPtNum = basNpgsql.NpgsqlDataRdr("ptnum").ToString().Trim _
                        AndAlso strSryym = basNpgsql.NpgsqlDataRdr("sryym").ToString().Trim) _
                       OrElse Cnt0 <= 1 Then
                    Else
                        'ブレイク
                        Cnt1 = Cnt1 + 1
                        dgvData.Rows.Add()

                        ' strTokumeiMode "0" shows the real number and names. Any other value
                        ' passes each of them through Convert_Tokumei with per-column arguments.
                        If strTokumeiMode = "0" Then
                            dgvData.Rows.Item(Cnt1).Cells(0).Value = StrPtNum
                            dgvData.Rows.Item(Cnt1).Cells(1).Value = strName
                            dgvData.Rows.Item(Cnt1).Cells(2).Value = strKanaName
                        Else
                            dgvData.Rows.Item(Cnt1).Cells(0).Value = basNetKyoutuu.Convert_Tokumei(StrPtNum, 3, "X")
                            dgvData.Rows.Item(Cnt1).Cells(1).Value = basNetKyoutuu.Convert_Tokumei(strName, 1, "〇")
                            dgvData.Rows.Item(Cnt1).Cells(2).Value = basNetKyoutuu.Convert_Tokumei(strKanaName, 3, "〇")
                        End If

                        dgvData.Rows.Item(Cnt1).Cells(3).Value = strSex
                        ' sryym must have at least six characters. A value of the form YYYYMM is
                        ' shown as YYYY/MM, and a shorter value makes Substring throw into the
                        ' Catch.
                        dgvData.Rows.Item(Cnt1).Cells(4).Value = strSryym.Substring(0, 4) + "/" + strSryym.Substring(4, 2)

                        dgvData.Rows.Item(Cnt1).Cells(5).Value = cntAsa(0)
                        dgvData.Rows.Item(Cnt1).Cells(6).Value = cntAsa(1)
                        dgvData.Rows.Item(Cnt1).Cells(7).Value = cntAsa(2)
                        dgvData.Rows.Item(Cnt1).Cells(8).Value = cntAsa(3)
                        dgvData.Rows.Item(Cnt1).Cells(9).Value = cntAsa(4)

                        dgvData.Rows.Item(Cnt1).Cells(10).Value = cntHiru(0)
                        dgvData.Rows.Item(Cnt1).Cells(11).Value = cntHiru(1)
                        dgvData.Rows.Item(Cnt1).Cells(12).Value = cntHiru(2)
                        dgvData.Rows.Item(Cnt1).Cells(13).Value = cntHiru(3)
                        dgvData.Rows.Item(Cnt1).Cells(14).Value = cntHiru(4)

                        dgvData.Rows.Item(Cnt1).Cells(15).Value = cntYuu(0)
                        dgvData.Rows.Item(Cnt1).Cells(16).Value = cntYuu(1)
                        dgvData.Rows.Item(Cnt1).Cells(17).Value = cntYuu(2)
                        dgvData.Rows.Item(Cnt1).Cells(18).Value = cntYuu(3)
                        dgvData.Rows.Item(Cnt1).Cells(19).Value = cntYuu(4)

                        intKensu = intKensu + 1

                        '計設定
                        For intCnt = 0 To 4
                            cntAsa(intCnt) = 0
                            cntHiru(intCnt) = 0
                            cntYuu(intCnt) = 0
                        Next

                        ' The new key is read from the row that caused the break, so this row
                        ' starts the next group and is counted into it just below.
                        StrPtNum = basNpgsql.NpgsqlDataRdr("ptnum").ToString().Trim
                        strName = basNpgsql.NpgsqlDataRdr("name").ToString().Trim
                        strKanaName = basNpgsql.NpgsqlDataRdr("kananame").ToString().Trim
                        strSex = "男"
                        If basNpgsql.NpgsqlDataRdr("sex").ToString = "2" Then
                            strSex = "女"
                        End If
                        strSryym = basNpgsql.NpgsqlDataRdr("sryym").ToString.Trim
                    End If


                    ' All 31 day columns are read for every row, whatever the month's length. Each
                    ' day adds one to slot 0 and one to slot (value + 1). For example, day_5 = 2
                    ' under the morning code raises cntAsa(0) and cntAsa(3). A day value outside 0
                    ' to 3 goes past the array bounds, and a non-numeric one makes Integer.Parse
                    ' fail. Either case ends in the Catch.
                    For intCnt = 1 To 31

                        strColum = "day_" + intCnt.ToString
                        intSyokujiKbn = Integer.Parse(basNpgsql.NpgsqlDataRdr(strColum).ToString())
                        ' srycdtotal is the same for every day of the row, and it decides which
                        ' meal's counters the row feeds. The existing comments label the three
                        ' codes as morning, noon and evening. A row with any other code adds to no
                        ' counter.
                        strWork = basNpgsql.NpgsqlDataRdr("srycdtotal").ToString()

                        If strWork = "99999918" Then
                            '朝
                            cntAsa(0) = cntAsa(0) + 1
                            cntAsaGoukei(0) = cntAsaGoukei(0) + 1

                            cntAsa(intSyokujiKbn + 1) = cntAsa(intSyokujiKbn + 1) + 1
                            cntAsaGoukei(intSyokujiKbn + 1) = cntAsaGoukei(intSyokujiKbn + 1) + 1

                        ElseIf strWork = "99999919" Then
                            '昼
                            cntHiru(0) = cntHiru(0) + 1
                            cntHiruGoukei(0) = cntHiruGoukei(0) + 1

                            cntHiru(intSyokujiKbn + 1) = cntHiru(intSyokujiKbn + 1) + 1
                            cntHiruGoukei(intSyokujiKbn + 1) = cntHiruGoukei(intSyokujiKbn + 1) + 1

                        ElseIf strWork = "99999920" Then
                            '夕
                            cntYuu(0) = cntYuu(0) + 1
                            cntYuuGoukei(0) = cntYuuGoukei(0) + 1

                            cntYuu(intSyokujiKbn + 1) = cntYuu(intSyokujiKbn + 1) + 1
                            cntYuuGoukei(intSyokujiKbn + 1) = cntYuuGoukei(intSyokujiKbn + 1) + 1

                        End If


                    Next

                    ' Lets the window process pending messages between rows, which keeps the UI
                    ' responsive during long reads.
                    System.Windows.Forms.Application.DoEvents()

                Loop

                'グリッドに表示
                Cnt1 = Cnt1 + 1
                dgvData.Rows.Add()
                If strTokumeiMode = "0" Then
                    'データグリッドにデータセット
                    dgvData.Rows.Item(Cnt1).Cells(0).Value = StrPtNum
                    dgvData.Rows.Item(Cnt1).Cells(1).Value = strName
                    dgvData.Rows.Item(Cnt1).Cells(2).Value = strKanaName
                Else
                    dgvData.Rows.Item(Cnt1).Cells(0).Value = basNetKyoutuu.Convert_Tokumei(StrPtNum, 3, "X")
                    dgvData.Rows.Item(Cnt1).Cells(1).Value = basNetKyoutuu.Convert_Tokumei(strName, 1, "〇")
                    dgvData.Rows.Item(Cnt1).Cells(2).Value = basNetKyoutuu.Convert_Tokumei(strKanaName, 3, "〇")
                End If
                dgvData.Rows.Item(Cnt1).Cells(3).Value = strSex
                dgvData.Rows.Item(Cnt1).Cells(4).Value = strSryym.Substring(0, 4) + "/" + strSryym.Substring(4, 2)

                dgvData.Rows.Item(Cnt1).Cells(5).Value = cntAsa(0)
                dgvData.Rows.Item(Cnt1).Cells(6).Value = cntAsa(1)
                dgvData.Rows.Item(Cnt1).Cells(7).Value = cntAsa(2)
                dgvData.Rows.Item(Cnt1).Cells(8).Value = cntAsa(3)
                dgvData.Rows.Item(Cnt1).Cells(9).Value = cntAsa(4)

                dgvData.Rows.Item(Cnt1).Cells(10).Value = cntHiru(0)
                dgvData.Rows.Item(Cnt1).Cells(11).Value = cntHiru(1)
                dgvData.Rows.Item(Cnt1).Cells(12).Value = cntHiru(2)
                dgvData.Rows.Item(Cnt1).Cells(13).Value = cntHiru(3)
                dgvData.Rows.Item(Cnt1).Cells(14).Value = cntHiru(4)

                dgvData.Rows.Item(Cnt1).Cells(15).Value = cntYuu(0)
                dgvData.Rows.Item(Cnt1).Cells(16).Value = cntYuu(1)
                dgvData.Rows.Item(Cnt1).Cells(17).Value = cntYuu(2)
                dgvData.Rows.Item(Cnt1).Cells(18).Value = cntYuu(3)
                dgvData.Rows.Item(Cnt1).Cells(19).Value = cntYuu(4)

                intKensu = intKensu + 1

                ' The total row's index equals the number of group rows before it. With three
                ' groups, Cnt1 is 2 after the last group and 3 here, so the label reads 合計：3件.
                Cnt1 = Cnt1 + 1
                dgvData.Rows.Add()
                dgvData.Rows.Item(Cnt1).Cells(0).Value = ""
                dgvData.Rows.Item(Cnt1).Cells(1).Value = ""
                dgvData.Rows.Item(Cnt1).Cells(2).Value = "合計：" + Cnt1.ToString + "件"
                dgvData.Rows.Item(Cnt1).Cells(3).Value = ""
                dgvData.Rows.Item(Cnt1).Cells(4).Value = ""

                dgvData.Rows.Item(Cnt1).Cells(5).Value = cntAsaGoukei(0)
                dgvData.Rows.Item(Cnt1).Cells(6).Value = cntAsaGoukei(1)
                dgvData.Rows.Item(Cnt1).Cells(7).Value = cntAsaGoukei(2)
                dgvData.Rows.Item(Cnt1).Cells(8).Value = cntAsaGoukei(3)
                dgvData.Rows.Item(Cnt1).Cells(9).Value = cntAsaGoukei(4)

                dgvData.Rows.Item(Cnt1).Cells(10).Value = cntHiruGoukei(0)
                dgvData.Rows.Item(Cnt1).Cells(11).Value = cntHiruGoukei(1)
                dgvData.Rows.Item(Cnt1).Cells(12).Value = cntHiruGoukei(2)
                dgvData.Rows.Item(Cnt1).Cells(13).Value = cntHiruGoukei(3)
                dgvData.Rows.Item(Cnt1).Cells(14).Value = cntHiruGoukei(4)

                dgvData.Rows.Item(Cnt1).Cells(15).Value = cntYuuGoukei(0)
                dgvData.Rows.Item(Cnt1).Cells(16).Value = cntYuuGoukei(1)
                dgvData.Rows.Item(Cnt1).Cells(17).Value = cntYuuGoukei(2)
                dgvData.Rows.Item(Cnt1).Cells(18).Value = cntYuuGoukei(3)
                dgvData.Rows.Item(Cnt1).Cells(19).Value = cntYuuGoukei(4)

                'グリッドを表示する
                dgvData.Visible = True

                ' The reader is closed only on this successful path.
                basNpgsql.NpgsqlDataRdr.Close()

            End If

            ' intKensu counts group rows only, not the total row, so it matches the figure in the
            ' total label.
            Me.GroupBox2.Text = "検索結果  " + intKensu.ToString + "件"

            intRet = 0

        Catch ex As Exception
            dgvData.Visible = True
            Windows.Forms.Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' The cursor is reset after both the success path and the error path.
        Windows.Forms.Cursor.Current = Cursors.Default

        Return intRet

    End Function

    ''' <summary>
    ''' Defines the 20 fixed columns: patient number, name, kana, sex, month, then five count
    ''' columns each for morning, noon and evening, in the same slot order as Set_Data's counter
    ''' arrays. It adds columns on every call, so calling it twice would double them. It returns 0
    ''' on success and -1 after showing an error.
    ''' </summary>
    Private Function Set_Grid() As Integer

        Dim GridCol As DataGridViewColumn
        Dim pCol As Integer
        Set_Grid = 0
        pCol = 0

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Try
            With dgvData
                .Visible = False
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column1", "患者番号")
                .Columns.Item(0).HeaderText = "患者番号"
                .Columns.Item(0).Width = 100
                .Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("column2", "氏名")
                .Columns.Item(1).HeaderText = "氏名"
                .Columns.Item(1).Width = 130
                .Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("column3", "フリガナ")
                .Columns.Item(2).HeaderText = "フリガナ"
                .Columns.Item(2).Width = 130
                .Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns.Add("column4", "性別")
                .Columns.Item(3).HeaderText = "性別"
                .Columns.Item(3).Width = 45
                .Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column5", "診療月")
                .Columns.Item(4).HeaderText = "診療月"
                .Columns.Item(4).Width = 80
                .Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns.Add("column6", "朝　計")
                .Columns.Item(5).HeaderText = "朝　計"
                .Columns.Item(5).Width = 80
                .Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column7", "朝　無し")
                .Columns.Item(6).HeaderText = "朝　無し"
                .Columns.Item(6).Width = 80
                .Columns.Item(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column8", "朝　食事")
                .Columns.Item(7).HeaderText = "朝　食事"
                .Columns.Item(7).Width = 80
                .Columns.Item(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column9", "朝　特食")
                .Columns.Item(8).HeaderText = "朝　特食"
                .Columns.Item(8).Width = 80
                .Columns.Item(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column10", "朝　流動")
                .Columns.Item(9).HeaderText = "朝　流動"
                .Columns.Item(9).Width = 80
                .Columns.Item(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column11", "昼　計")
                .Columns.Item(10).HeaderText = "昼　計"
                .Columns.Item(10).Width = 80
                .Columns.Item(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column12", "昼　無し")
                .Columns.Item(11).HeaderText = "昼　無し"
                .Columns.Item(11).Width = 80
                .Columns.Item(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column13", "昼　食事")
                .Columns.Item(12).HeaderText = "昼　食事"
                .Columns.Item(12).Width = 80
                .Columns.Item(12).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column14", "昼　特食")
                .Columns.Item(13).HeaderText = "昼　特食"
                .Columns.Item(13).Width = 80
                .Columns.Item(13).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column15", "昼　流動")
                .Columns.Item(14).HeaderText = "昼　流動"
                .Columns.Item(14).Width = 80
                .Columns.Item(14).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column16", "夕　計")
                .Columns.Item(15).HeaderText = "夕　計"
                .Columns.Item(15).Width = 80
                .Columns.Item(15).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column17", "夕　無し")
                .Columns.Item(16).HeaderText = "夕　無し"
                .Columns.Item(16).Width = 80
                .Columns.Item(16).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column18", "夕　食事")
                .Columns.Item(17).HeaderText = "夕　食事"
                .Columns.Item(17).Width = 80
                .Columns.Item(17).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column19", "夕　特食")
                .Columns.Item(18).HeaderText = "夕　特食"
                .Columns.Item(18).Width = 80
                .Columns.Item(18).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                .Columns.Add("column20", "夕　流動")
                .Columns.Item(19).HeaderText = "夕　流動"
                .Columns.Item(19).Width = 80
                .Columns.Item(19).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' The count columns get the grouped format. cmdOUT_Click swaps this out
                ' temporarily during an export and then restores it.
                For pCol = 5 To 19
                    dgvData.Columns.Item(pCol).DefaultCellStyle.Format = "#,##0"
                Next

                'データグリッドのカラムを非ソートに設定
                For Each GridCol In dgvData.Columns
                    GridCol.SortMode = DataGridViewColumnSortMode.NotSortable
                Next

                ' Clicking any cell selects the whole row.
                dgvData.SelectionMode = DataGridViewSelectionMode.FullRowSelect

                dgvData.Visible = True

            End With
            Set_Grid = 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー発生", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Set_Grid = -1
        End Try
    End Function

End Class
