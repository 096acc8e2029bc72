Namespace clsEIGYO

    ''' <summary>
    ''' 営業マスタ (table eigyo): the weather of a store on a day.
    ''' </summary>
    Public Class mclsEIGYO

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mintYMD As Integer
        Public mstrTENKINM1 As String

        ' 機能: 天気名称取得（該当なしは False）
        Public Function Fnc日付_３天気名称() As Boolean
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT tenkinm1 FROM eigyo WHERE kaisya = @p0 AND tenpo = @p1 AND ymd = @p2", mintKAISYA, mintTENPO, mintYMD)
            If drw Is Nothing Then Return False
            mstrTENKINM1 = drw("tenkinm1")
            Return True
        End Function

    End Class

End Namespace
