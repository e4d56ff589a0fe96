''' <summary>
''' Keeps one shared PostgreSQL connection, command and reader in module fields, together with the
''' department codes and names read from tbl_syskanri. NpgsqlConn and NpgsqlCmd must be created and
''' opened elsewhere before these functions run. Create_Connection_Npgsql2 only builds the
''' connection string from basORCA's settings. Execute_QueryNpgSQL leaves its reader open in
''' NpgsqlDataRdr for the caller, and the next call closes it.
''' </summary>
Module basNpgsql
    'ORCAのデータベース (PostgreSQL) への接続

    Public strNpgsqlConnection As String = ""
    Public NpgsqlConn As NpgsqlConnection
    Public NpgsqlCmd As NpgsqlCommand
    Public NpgsqlDataRdr As NpgsqlDataReader
    Public NpgsqlConnOpen As Boolean = False

    '診療科
    Public intORCAKaCount As Integer = 0
    Public strORCAKaCode() As String
    Public strORCAKaName() As String

    Public Function Create_Connection_Npgsql2() As String
        '接続設定から接続文字列を作る
        Dim sbConn As New NpgsqlConnectionStringBuilder

        sbConn.Host = basORCA.strORCAIPAddress
        ' Integer.Parse throws on a non-numeric port, and nothing here catches it.
        sbConn.Port = Integer.Parse(basORCA.strORCAPort)
        sbConn.Database = basORCA.strORCADBName
        sbConn.Username = basORCA.strORCAUser
        sbConn.Password = basORCA.strORCAPassword

        Return sbConn.ConnectionString
    End Function

    Public Function Execute_QueryNpgSQL(ByVal strSQL As String, ByVal intMode As Integer) As Integer
        'SQLを実行して NpgsqlDataRdr に結果を読む (intMode 1:データ取得)
        Try
            '前回の検索で開いたままのリーダーを閉じる
            If NpgsqlDataRdr IsNot Nothing AndAlso Not NpgsqlDataRdr.IsClosed Then
                NpgsqlDataRdr.Close()
            End If

            NpgsqlCmd.Connection = NpgsqlConn
            NpgsqlCmd.CommandText = strSQL
            ' Clears parameters left by earlier queries, so strSQL must carry its own values.
            NpgsqlCmd.Parameters.Clear()
            NpgsqlDataRdr = NpgsqlCmd.ExecuteReader()

            Return 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "SQLエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End Try
    End Function

    Public Function ORCA_Get_Ka_Data() As Integer
        '診療科を読む (件数を返す)
        Dim lstCode As New List(Of String)
        Dim lstName As New List(Of String)

        Try
            NpgsqlCmd.Connection = NpgsqlConn
            NpgsqlCmd.CommandText = "select kbncd,kanritbl from tbl_syskanri where kanricd=@kanricd order by kbncd"
            NpgsqlCmd.Parameters.Clear()
            NpgsqlCmd.Parameters.AddWithValue("kanricd", "1005")

            ' This reader is disposed here, so the shared command is free for the next query.
            Using rdrKa As NpgsqlDataReader = NpgsqlCmd.ExecuteReader()
                Do While rdrKa.Read()
                    lstCode.Add(rdrKa("kbncd").ToString().Trim)
                    lstName.Add(rdrKa("kanritbl").ToString().Trim)
                Loop
            End Using
            NpgsqlCmd.Parameters.Clear()

            ' The arrays are replaced only after every row is read; on an error the old ones stay.
            ' intORCAKaCount is not set here, so the caller must store the returned count before
            ' calling Add_Ka_Data2CombBox.
            strORCAKaCode = lstCode.ToArray()
            strORCAKaName = lstName.ToArray()

            Return lstCode.Count
        Catch ex As Exception
            MessageBox.Show(ex.Message, "SQLエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Item 0 is empty and each later item is "code-name", such as "01-内科". The loop trusts
    ''' intORCAKaCount, so a count larger than the arrays throws and returns -1.
    ''' </summary>
    Public Function Add_Ka_Data2CombBox(ByVal cmbKa As ComboBox) As Integer
        '診療科をコンボボックスに入れる (先頭の空白は全診療科)
        Try
            cmbKa.Items.Clear()
            cmbKa.Items.Add("")
            For intCnt As Integer = 0 To intORCAKaCount - 1
                cmbKa.Items.Add(strORCAKaCode(intCnt) + "-" + strORCAKaName(intCnt))
            Next
            Return 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End Try
    End Function

End Module
