''' <summary>
''' Holds the database connection settings in module fields and moves them to and from the [ORCA]
''' section of the program's INI file. Get_Sys_ORCA2 overwrites every field, falling back to port
''' 5432, database and user "orca", and an empty address and password. Put_Sys_ORCA2 writes the
''' current values back, one key per call.
''' </summary>
Module basORCA
    'ORCAの接続設定

    Public strORCAIPAddress As String = ""
    Public strORCAPort As String = "5432"
    Public strORCADBName As String = "orca"
    Public strORCAUser As String = "orca"
    Public strORCAPassword As String = ""

    Public Function Get_Sys_ORCA2() As Integer
        'INIファイルから接続設定を読む
        Dim strV As New System.Text.StringBuilder(256)
        Dim strF As String

        strF = basNetKyoutuu.Get_AppPath() & "\" & basNetKyoutuu.Get_AppExeName2() & ".ini"

        ' One StringBuilder is reused for every key. GetPrivateProfileString clears it on each
        ' call, so each ToString must run before the next read.
        basNetKyoutuu.GetPrivateProfileString("ORCA", "IPAddress", "", strV, strV.Capacity, strF)
        strORCAIPAddress = strV.ToString()
        basNetKyoutuu.GetPrivateProfileString("ORCA", "Port", "5432", strV, strV.Capacity, strF)
        strORCAPort = strV.ToString()
        basNetKyoutuu.GetPrivateProfileString("ORCA", "DBName", "orca", strV, strV.Capacity, strF)
        strORCADBName = strV.ToString()
        basNetKyoutuu.GetPrivateProfileString("ORCA", "User", "orca", strV, strV.Capacity, strF)
        strORCAUser = strV.ToString()
        basNetKyoutuu.GetPrivateProfileString("ORCA", "Password", "", strV, strV.Capacity, strF)
        strORCAPassword = strV.ToString()

        Return 0
    End Function

    Public Function Put_Sys_ORCA2() As Integer
        'INIファイルに接続設定を書く
        Dim strF As String

        strF = basNetKyoutuu.Get_AppPath() & "\" & basNetKyoutuu.Get_AppExeName2() & ".ini"

        basNetKyoutuu.WritePrivateProfileString("ORCA", "IPAddress", strORCAIPAddress, strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "Port", strORCAPort, strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "DBName", strORCADBName, strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "User", strORCAUser, strF)
        basNetKyoutuu.WritePrivateProfileString("ORCA", "Password", strORCAPassword, strF)

        Return 0
    End Function

End Module
