Namespace clsMAKER

    ''' <summary>
    ''' メーカーマスタ (table maker). Set mudtMAKER(0)'s company and code, call fncメーカー_get, read mstrNAME.
    ''' </summary>
    Public Class mclsMAKER

        Public Structure MAKERData
            Dim mintKAISYA As Integer
            Dim mintMAKER As Integer
            Dim mstrNAME As String
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtMAKER(0) As MAKERData

        ' 機能: メーカー名称取得（該当なしは False）
        Public Function fncメーカー_get() As Boolean
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT name FROM maker WHERE kaisya = @p0 AND code = @p1", mudtMAKER(0).mintKAISYA, mudtMAKER(0).mintMAKER)
            If drw Is Nothing Then Return False
            mudtMAKER(0).mstrNAME = drw("name")
            Return True
        End Function

    End Class

End Namespace
