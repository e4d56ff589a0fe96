'テスト共通: INIファイルの準備、frmMain の起動、モーダルダイアログへの応答
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared helpers for every test. Tests run one at a time because they share one INI file and the
''' program's module-level state.
''' </summary>
Module basTestKyoutuu

    'ORCAの代替データベース (stubs/orca-db/start.sh)
    Public Const ORCA_PORT As String = "54329"

    ''' <summary>
    ''' Uses the same path expression the program builds, so tests read and write the very file the
    ''' program uses.
    ''' </summary>
    Public Function Get_IniFile() As String
        'プログラムが読むINIファイル
        Return basNetKyoutuu.Get_AppPath() & "\" & basNetKyoutuu.Get_AppExeName2() & ".ini"
    End Function

    Public Sub Put_Ini(ByVal strPort As String)
        'INIファイルを初回起動 (試用)・匿名モードなし・ORCAの接続設定ありにする
        Dim strF As String = Get_IniFile()
        ' An empty FirstDay makes Get_FreeDayLeft read nothing, so it treats the next start as the
        ' first run and records today.
        basNetKyoutuu.WritePrivateProfileString("KaniPass", "FirstDay", "", strF)
        basNetKyoutuu.WritePrivateProfileString("Option", "Tokumei", "0", strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "IPAddress", "127.0.0.1", strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "Port", strPort, strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "DBName", "orca", strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "User", "orca", strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "Password", "orca", strF)
    End Sub

    ''' <summary>
    ''' The DialogAnswer must already exist, because any modal dialog shown during Show runs its own
    ''' message loop and only the timer can press its buttons. DoEvents then lets the queued
    ''' messages run before returning.
    ''' </summary>
    Public Function Open_Main() As frmMain
        'frmMain を開く (ダイアログには先に作った DialogAnswer が答える)
        Dim frmTest As New frmMain
        frmTest.Show()
        Application.DoEvents()
        Return frmTest
    End Function

    Public Sub Search(ByVal frmTest As frmMain, ByVal dtmFrom As Date, ByVal dtmTo As Date, ByVal strKa As String)
        '検索条件を入れて検索ボタンを押す
        frmTest.txtSDay1.Value = dtmFrom
        frmTest.txtSDay2.Value = dtmTo
        frmTest.cmbSKa.Text = strKa
        frmTest.cmdSearch.PerformClick()
    End Sub

    ''' <summary>
    ''' Uses each cell's Value, not FormattedValue, converted with Convert.ToString.
    ''' </summary>
    Public Function Get_Row(ByVal frmTest As frmMain, ByVal intRow As Integer) As String
        'グリッドの1行をカンマ区切りにする
        Dim lstCell As New List(Of String)
        For Each dgvCell As DataGridViewCell In frmTest.dgvData.Rows(intRow).Cells
            lstCell.Add(Convert.ToString(dgvCell.Value))
        Next
        Return String.Join(",", lstCell.ToArray())
    End Function

End Module

''' <summary>
''' Answers modal dialogs from a UI-thread timer. Every 200 ms it fills the controls named through
''' Input, records the dialog in lstSeen, and presses a button whose text, with &amp; removed,
''' starts with the next queued answer. The answer 閉じる closes the dialog without a button. After 75
''' ticks (15 s) with nothing to press, it clears the queue, records TIMEOUT and closes the dialog.
''' </summary>
Public Class DialogAnswer
    Implements IDisposable
    '利用者と同じように、開いたダイアログのボタンを順に押すタイマー

    Public ReadOnly lstSeen As New List(Of String)      '答えたダイアログ (タイトル|コントロールの文字)
    Private ReadOnly queButton As New Queue(Of String)
    Private ReadOnly dicInput As New Dictionary(Of String, String)
    Private WithEvents tmrAnswer As New Timer With {.Interval = 200}
    Private intWait As Integer = 0

    Public Sub New(ByVal ParamArray aryButton() As String)
        For Each strButton As String In aryButton
            queButton.Enqueue(strButton)
        Next
        tmrAnswer.Start()
    End Sub

    Public Function Input(ByVal strControl As String, ByVal strValue As String) As DialogAnswer
        'ボタンを押す前に、この名前のコントロールに値を入れる
        dicInput(strControl) = strValue
        Return Me
    End Function

    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        Dim frmTop As Form = Nothing
        Dim cmdPress As Button = Nothing

        For Each frmOpen As Form In Application.OpenForms
            ' Keeps the last visible modal form in OpenForms order as the dialog to answer.
            If frmOpen.Visible AndAlso frmOpen.Modal Then frmTop = frmOpen
        Next
        If frmTop Is Nothing Then Return

        For Each ctlFound As Control In All_Controls(frmTop)
            If dicInput.ContainsKey(ctlFound.Name) Then
                If TypeOf ctlFound Is CheckBox Then
                    CType(ctlFound, CheckBox).Checked = CBool(dicInput(ctlFound.Name))
                Else
                    ctlFound.Text = dicInput(ctlFound.Name)
                End If
            End If
            ' Matching is by prefix, and when several enabled buttons match, the last one found
            ' wins.
            If queButton.Count > 0 AndAlso TypeOf ctlFound Is Button AndAlso ctlFound.Enabled AndAlso ctlFound.Text.Replace("&", "").StartsWith(queButton.Peek()) Then
                cmdPress = CType(ctlFound, Button)
            End If
        Next

        If cmdPress Is Nothing AndAlso (queButton.Count = 0 OrElse queButton.Peek() <> "閉じる") Then
            '押せるボタンが無いまま 15 秒たったら閉じて止まらないようにする
            intWait += 1
            If intWait < 75 Then Return
            queButton.Clear()
            lstSeen.Add("TIMEOUT")
        End If
        intWait = 0
        ' Records the title, then every control's text joined by commas, with disabled ones marked
        ' (無効), for example 試用(&T)(無効).
        lstSeen.Add(frmTop.Text + "|" + String.Join(",", All_Controls(frmTop).ConvertAll(Function(c) c.Text + If(c.Enabled, "", "(無効)")).ToArray()))
        '押した先で開くダイアログにも答えられるよう、タイマーの処理を終えてから押す
        If queButton.Count > 0 Then queButton.Dequeue()
        If cmdPress IsNot Nothing Then
            frmTop.BeginInvoke(New MethodInvoker(AddressOf cmdPress.PerformClick))
        Else
            frmTop.BeginInvoke(New MethodInvoker(AddressOf frmTop.Close))
        End If
    End Sub

    ''' <summary>
    ''' Walks depth-first, each parent before its children, so controls inside containers are
    ''' included.
    ''' </summary>
    Private Function All_Controls(ByVal ctlParent As Control) As List(Of Control)
        Dim lstControl As New List(Of Control)
        For Each ctlChild As Control In ctlParent.Controls
            lstControl.Add(ctlChild)
            lstControl.AddRange(All_Controls(ctlChild))
        Next
        Return lstControl
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmrAnswer.Stop()
        tmrAnswer.Dispose()
    End Sub

End Class
