''' <summary>
''' Writes a DataGridView to a Shift_JIS CSV file: one header line from the column HeaderText, then
''' one line per grid row from each cell's FormattedValue, with every field passed through
''' Quote_CSV. An existing file is overwritten. DGV2CSV returns 0 on success and -1 on any
''' exception, for example an unwritable path.
''' </summary>
Module basDataGridView2CSVFile
    'データグリッドビューをCSVファイルに出力する

    Public Function DGV2CSV(ByVal dgv As DataGridView, ByVal strFileName As String) As Integer
        '見出しと各行の表示値を Shift_JIS で書く (0:成功 -1:失敗)
        Dim lstCell As New List(Of String)

        Try
            Using swCSV As New System.IO.StreamWriter(strFileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
                For Each dgvCol As DataGridViewColumn In dgv.Columns
                    lstCell.Add(Quote_CSV(dgvCol.HeaderText))
                Next
                swCSV.WriteLine(String.Join(",", lstCell.ToArray()))

                For Each dgvRow As DataGridViewRow In dgv.Rows
                    lstCell.Clear()
                    For Each dgvCell As DataGridViewCell In dgvRow.Cells
                        lstCell.Add(Quote_CSV(Convert.ToString(dgvCell.FormattedValue)))
                    Next
                    swCSV.WriteLine(String.Join(",", lstCell.ToArray()))
                Next
            End Using
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Function Quote_CSV(ByVal strValue As String) As String
        'カンマ・引用符・改行を含む値は引用符で囲む
        If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
            ' Inner quotes are doubled, so the value 5"x is written as "5""x".
            Return """" + strValue.Replace("""", """""") + """"
        End If
        Return strValue
    End Function

End Module
