Namespace clsSNAME

    ''' <summary>
    ''' その他名称マスタ (table sname): a name and a value per company, main key and sub key.
    ''' </summary>
    Public Class mclsSNAME

        Public Structure SNAMEData
            Dim mintKAISYA As Integer
            Dim mintMAIN As Integer
            Dim mlngSUB As Long
            Dim mstrNAME As String
            Dim mdecVALUE1 As Decimal
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As SNAMEData

        ' 機能: その他名称取得（該当なしは False）
        Public Function fncその他名_get() As Boolean
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT name, value1 FROM sname WHERE kaisya = @p0 AND main = @p1 AND sub = @p2", mudtSNAME(0).mintKAISYA, mudtSNAME(0).mintMAIN, mudtSNAME(0).mlngSUB)
            If drw Is Nothing Then Return False
            mudtSNAME(0).mstrNAME = drw("name")
            mudtSNAME(0).mdecVALUE1 = drw("value1")
            Return True
        End Function

    End Class

End Namespace
