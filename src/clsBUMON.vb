Namespace clsBUMON

    ''' <summary>
    ''' 部門マスタ (table bumon). Set mudtBUMON(0)'s company and code, call fnc部門_get, read mstrNAME.
    ''' </summary>
    Public Class mclsBUMON

        Public Structure BUMONData
            Dim mintKAISYA As Integer
            Dim mintBUMON As Integer
            Dim mstrNAME As String
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtBUMON(0) As BUMONData

        ' 機能: 部門名称取得（該当なしは False）
        Public Function fnc部門_get() As Boolean
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT name FROM bumon WHERE kaisya = @p0 AND code = @p1", mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintBUMON)
            If drw Is Nothing Then Return False
            mudtBUMON(0).mstrNAME = drw("name")
            Return True
        End Function

    End Class

End Namespace
