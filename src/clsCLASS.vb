Namespace clsCLASS

    ''' <summary>
    ''' クラスマスタ (table class). Set mudtCLASS(0)'s company and code, call fncクラス_get, read mstrNAME.
    ''' </summary>
    Public Class mclsCLASS

        Public Structure CLASSData
            Dim mintKAISYA As Integer
            Dim mintCLASS As Integer
            Dim mstrNAME As String
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtCLASS(0) As CLASSData

        ' 機能: クラス名称取得（該当なしは False）
        Public Function fncクラス_get() As Boolean
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT name FROM class WHERE kaisya = @p0 AND code = @p1", mudtCLASS(0).mintKAISYA, mudtCLASS(0).mintCLASS)
            If drw Is Nothing Then Return False
            mudtCLASS(0).mstrNAME = drw("name")
            Return True
        End Function

    End Class

End Namespace
