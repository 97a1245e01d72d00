'//=====================================================================================
'// Stand-ins for suite master classes and the master lookup form of which MT2222 only
'// hands on the connection and the common database object: clsBumon (部門),
'// clsTanto (担当者), clsEigyo (営業) and FrmMs_Get (master lookup).
'//=====================================================================================
Imports Npgsql

Namespace clsBumon
    Public Class mclsBumon
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsTanto
    Public Class mclsTanto
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace clsEigyo
    Public Class mclsEigyo
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace FrmMs_Get
    Public Class mFrmMs_Get
        Public mcnnMate As NpgsqlConnection
    End Class
End Namespace
