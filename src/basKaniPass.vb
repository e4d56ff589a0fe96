''' <summary>
''' Holds the trial and registration settings and counts the remaining trial days from a first-run
''' date kept under [KaniPass] FirstDay in the program's INI file. intUserComplet is the result
''' other code reads: -1 none, 0 trial, 1 registered.
''' </summary>
Module basKaniPass
    '簡単パスワード (試用期間と登録)

    Public intFreeDay As Integer = 7            '試用日数
    Public strProductID1 As String = ""         '製品ID
    Public strProductID2 As String = ""
    Public intPassHoushiki As Integer = 1       'パスワード方式
    Public strMemberHP As String = ""           'パスワードを取得する会員ページ
    Public intUserComplet As Integer = -1       '-1:環境なし 0:試用中 1:登録済
    Public intDedbugMode As Integer = 0

    ''' <summary>
    ''' Returns intFreeDay minus the days since FirstDay, capped at intFreeDay. With 7 days and a
    ''' first run 8 days ago it returns -1; a future date still gives 7; an unreadable date gives 0.
    ''' The first call records today's date.
    ''' </summary>
    Public Function Get_FreeDayLeft() As Integer
        '試用期間の残り日数 (初回起動日をINIファイルに記録して数える)
        Dim strV As New System.Text.StringBuilder(256)
        Dim strF As String
        Dim dtmFirst As Date

        strF = basNetKyoutuu.Get_AppPath() & "\" & basNetKyoutuu.Get_AppExeName2() & ".ini"
        basNetKyoutuu.GetPrivateProfileString("KaniPass", "FirstDay", "", strV, strV.Capacity, strF)

        If strV.Length = 0 Then
            '初回起動日を記録
            dtmFirst = Date.Today
            basNetKyoutuu.WritePrivateProfileString("KaniPass", "FirstDay", dtmFirst.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture), strF)
        ElseIf Not Date.TryParseExact(strV.ToString(), "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtmFirst) Then
            '読めない記録は期限切れとする
            Return 0
        End If

        '先の日付で試用期間が延びないようにする
        Return Math.Min(intFreeDay, intFreeDay - (Date.Today - dtmFirst).Days)
    End Function

End Module
