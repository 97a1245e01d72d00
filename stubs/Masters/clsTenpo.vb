'//=====================================================================================
'// Stand-in for the suite's store master class (clsTenpo): store names from the
'// stand-in database's tenpo table.
'//=====================================================================================
Imports Npgsql

Namespace clsTenpo

    Public Class mclsTenpo

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' 店舗名称を返す。店舗がなければ ""
        ''' </summary>
        Public Function Fnc店舗名称取得(ByVal intKaisya As Integer, ByVal intTenpo As Integer) As String
            Using cmd As New NpgsqlCommand("SELECT nm FROM tenpo WHERE kaisya = @kaisya AND tenpo = @tenpo", mcnnMate)
                cmd.Parameters.AddWithValue("kaisya", intKaisya)
                cmd.Parameters.AddWithValue("tenpo", intTenpo)
                Dim objNm As Object = cmd.ExecuteScalar()
                If objNm Is Nothing Then
                    Return ""
                End If
                Return CStr(objNm)
            End Using
        End Function

    End Class

End Namespace
