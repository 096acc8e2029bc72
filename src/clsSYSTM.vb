Namespace clsSYSTM

    ''' <summary>
    ''' システムマスタ (table systm): the first month of the fiscal year and the closing day.
    ''' </summary>
    Public Class mclsSYSTM

        Public Structure SYSTMData
            Dim mintKAISYA As Integer
            Dim mintHAJIME As Integer
            Dim mintSIME As Integer
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As SYSTMData

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New SYSTMData
        End Sub

        ' 機能: システム情報取得（該当なしは False）
        Public Function fncシステム_get() As Boolean
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT hajime, sime FROM systm WHERE kaisya = @p0", mudtSYSTM(0).mintKAISYA)
            If drw Is Nothing Then Return False
            mudtSYSTM(0).mintHAJIME = drw("hajime")
            mudtSYSTM(0).mintSIME = drw("sime")
            Return True
        End Function

    End Class

End Namespace
