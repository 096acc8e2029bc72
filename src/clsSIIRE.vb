Namespace clsSIIRE

    ''' <summary>
    ''' 仕入先マスタ. This program only hands it the shared connection and gobjCommDB.
    ''' </summary>
    Public Class mclsSIIRE
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
