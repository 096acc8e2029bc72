Namespace clsTANTO

    ''' <summary>
    ''' 担当者マスタ. This program only hands it the shared connection and gobjCommDB.
    ''' </summary>
    Public Class mclsTANTO
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
