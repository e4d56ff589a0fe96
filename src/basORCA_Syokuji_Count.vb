''' <summary>
''' Holds the Tokumei option in a shared field: Get_Sys loads it from the ini file beside the
''' executable, and Put_Sys writes the field back there.
''' </summary>
Module basORCA_Syokuji_Count
    Public strTokumeiMode As String = "0"

    Public Function Get_Sys() As Integer
        Dim strV As System.Text.StringBuilder
        Dim strF As String
        Dim retValue As Integer

        'バッファの取得
        strV = New System.Text.StringBuilder()
        strV.Capacity = 256

        'ファイル名を決定
        strF = System.Windows.Forms.Application.StartupPath
        ' Adds the separator only when it is missing, because a root-folder path already ends with
        ' one.
        If Not (strF.EndsWith("\")) Then strF += "\"
        strF += basNetKyoutuu.Get_AppExeName2() & ".ini"
        ' When the key or the file is missing, the default "0" is stored in the field.
        retValue = basNetKyoutuu.GetPrivateProfileString("Option", "Tokumei", "0", strV, strV.Capacity, strF)
        strTokumeiMode = strV.ToString()

        Return 0
    End Function

    Public Function Put_Sys() As Integer
        Dim strF As String
        Dim retValue As Integer
        'ファイル名を決定
        strF = System.Windows.Forms.Application.StartupPath
        If Not (strF.EndsWith("\")) Then strF += "\"
        strF += basNetKyoutuu.Get_AppExeName2() & ".ini"
        retValue = basNetKyoutuu.WritePrivateProfileString("Option", "Tokumei", strTokumeiMode, strF)
        Return 0
    End Function

End Module
