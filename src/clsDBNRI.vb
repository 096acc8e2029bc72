Namespace clsDBNRI

    ''' <summary>
    ''' 大分類マスタ. This program only hands it the shared connection and gobjCommDB.
    ''' </summary>
    Public Class mclsDBNRI
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
