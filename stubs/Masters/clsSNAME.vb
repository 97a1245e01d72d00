'//=====================================================================================
'// Stand-in for the suite's name master class (clsSNAME): code/name rows of one name
'// kind (main 20 = 客層) and the store × segment rows of the report, from the stand-in
'// database's sname and tenpo tables.
'//=====================================================================================
Imports Npgsql

Namespace clsSNAME

    Public Class mclsSNAME

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintMain As Integer

        ''' <summary>
        ''' 名称区分 mintMain の CD／NM を dtb に読み込む
        ''' </summary>
        Public Function fncSNAME_DataTable_Get_NM(ByVal dtb As DataTable) As Boolean
            dtb.Clear()
            Using cmd As New NpgsqlCommand("SELECT cd, nm FROM sname WHERE kaisya = @kaisya AND main = @main ORDER BY cd", mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", mintKaisya)
                cmd.Parameters.AddWithValue("main", mintMain)
                Using rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        Dim row As DataRow = dtb.NewRow()
                        row("CD") = rdr.GetInt64(0)
                        row("NM") = rdr.GetString(1)
                        dtb.Rows.Add(row)
                    End While
                End Using
            End Using
            Return dtb.Rows.Count > 0
        End Function

        ''' <summary>
        ''' 店舗範囲の各店舗 × 客層範囲の各客層の行を dtb に作る。blnTenpo で店舗ごと、
        ''' blnAll で全店(99999)の行を作る
        ''' </summary>
        Public Function FncSNAME_DataTable_Get_KYKSO(ByVal dtb As DataTable, ByVal blnTenpo As Boolean, ByVal blnAll As Boolean,
                                                     ByVal intTenpoFrom As Integer, ByVal intTenpoTo As Integer,
                                                     ByVal intKyksoFrom As Integer, ByVal intKyksoTo As Integer) As Boolean
            Dim lstTenpo As New List(Of Integer)
            Dim lstKykso As New List(Of KeyValuePair(Of Integer, String))

            Using cmd As New NpgsqlCommand("SELECT tenpo FROM tenpo WHERE kaisya = @kaisya AND tenpo BETWEEN @from AND @to ORDER BY tenpo", mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", mintKaisya)
                cmd.Parameters.AddWithValue("from", intTenpoFrom)
                cmd.Parameters.AddWithValue("to", intTenpoTo)
                Using rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        lstTenpo.Add(rdr.GetInt32(0))
                    End While
                End Using
            End Using
            Using cmd As New NpgsqlCommand("SELECT cd, nm FROM sname WHERE kaisya = @kaisya AND main = 20 AND cd BETWEEN @from AND @to ORDER BY cd", mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", mintKaisya)
                cmd.Parameters.AddWithValue("from", CLng(intKyksoFrom))
                cmd.Parameters.AddWithValue("to", CLng(intKyksoTo))
                Using rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        lstKykso.Add(New KeyValuePair(Of Integer, String)(CInt(rdr.GetInt64(0)), rdr.GetString(1)))
                    End While
                End Using
            End Using

            If Not blnTenpo Then
                lstTenpo.Clear()
            End If
            If blnAll Then
                lstTenpo.Add(99999)
            End If
            For Each intTenpo As Integer In lstTenpo
                For Each kykso In lstKykso
                    If dtb.Rows.Find(New Object() {intTenpo, kykso.Key}) Is Nothing Then
                        Dim row As DataRow = dtb.NewRow()
                        row("TENPO") = intTenpo
                        row("KYKSO") = kykso.Key
                        row("NAME") = kykso.Value
                        dtb.Rows.Add(row)
                    End If
                Next
            Next
            Return True
        End Function

    End Class

End Namespace
