Namespace clsKMF

    ''' <summary>
    ''' KMFマスタ. This program only hands it the shared connection and gobjCommDB.
    ''' </summary>
    Public Class mclsKMF
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
