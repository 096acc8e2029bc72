Namespace clsBUNRI

    ''' <summary>
    ''' 分類マスタ (table bunri). Set mudtBUNRI(0)'s company and code, call fnc分類_get, read mstrNAME.
    ''' </summary>
    Public Class mclsBUNRI

        Public Structure BUNRIData
            Dim mintKAISYA As Integer
            Dim mintBUNRI As Integer
            Dim mstrNAME As String
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtBUNRI(0) As BUNRIData

        ' 機能: 分類名称取得（該当なしは False）
        Public Function fnc分類_get() As Boolean
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT name FROM bunri WHERE kaisya = @p0 AND code = @p1", mudtBUNRI(0).mintKAISYA, mudtBUNRI(0).mintBUNRI)
            If drw Is Nothing Then Return False
            mudtBUNRI(0).mstrNAME = drw("name")
            Return True
        End Function

    End Class

End Namespace
