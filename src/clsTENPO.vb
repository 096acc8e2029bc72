Namespace clsTENPO

    ''' <summary>
    ''' 店舗マスタ (table tenpo). Set mudtTENPO(0)'s company and code, call fnc店舗_get, read mstrNAME.
    ''' </summary>
    Public Class mclsTENPO

        Public Structure TENPOData
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mstrNAME As String
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtTENPO(0) As TENPOData

        ' 機能: 店舗名称取得（該当なしは False）
        Public Function fnc店舗_get() As Boolean
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT name FROM tenpo WHERE kaisya = @p0 AND code = @p1", mudtTENPO(0).mintKAISYA, mudtTENPO(0).mintTENPO)
            If drw Is Nothing Then Return False
            mudtTENPO(0).mstrNAME = drw("name")
            Return True
        End Function

    End Class

End Namespace
