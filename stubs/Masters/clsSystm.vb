'//=====================================================================================
'// Stand-in for the suite's system master class (clsSystm): company, fiscal-year start
'// month (期首) and closing day (締日) from the stand-in database's systm table.
'//=====================================================================================
Imports Npgsql

Namespace clsSystm

    Public Structure SYSTM
        Public mintKAISYA As Integer        '会社
        Public mintHAJIME As Integer        '期首月
        Public mintSIME As Integer          '締日(0,31:月末)
    End Structure

    Public Class mclsSystm

        Public mcnnMate As NpgsqlConnection
        Public mudtSYSTM(0) As SYSTM

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>
        ''' mudtSYSTM(0).mintKAISYA の会社のシステムマスターを mudtSYSTM(0) に読み込む
        ''' </summary>
        Public Function fncシステム_get() As Boolean
            Using cmd As New NpgsqlCommand("SELECT hajime, sime FROM systm WHERE kaisya = @kaisya", mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", mudtSYSTM(0).mintKAISYA)
                Using rdr = cmd.ExecuteReader()
                    If Not rdr.Read() Then
                        Return False
                    End If
                    mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                    mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
                End Using
            End Using
            Return True
        End Function

    End Class

End Namespace
