Namespace clsREGMF

    ''' <summary>
    ''' レジマスタ. This program only hands it the shared connection and gobjCommDB.
    ''' </summary>
    Public Class mclsREGMF
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
