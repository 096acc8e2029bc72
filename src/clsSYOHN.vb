Namespace clsSYOHN

    ''' <summary>
    ''' 商品マスタ (table syohn). With mintSyohnTenpoLock 0 one product master serves every store
    ''' and is kept under store 0; with 1 each store has its own rows.
    ''' </summary>
    Public Class mclsSYOHN

        Public Structure SYOHNData
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mlngCD As Long
            Dim mstrNAME As String
            Dim mintMAKER As Integer
            Dim mstrHINBAN As String
            Dim mintCOLONO As Integer
            Dim mintSIZENO As Integer
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Single-element array: callers set the keys in element 0 and fnc商品_get writes the found
        ''' fields back into it.
        ''' </summary>
        Public mudtSYOHN(0) As SYOHNData
        ''' <summary>
        ''' 0 reads the shared rows under store 0; any other value reads the store's own rows.
        ''' </summary>
        Public mintSyohnTenpoLock As Integer

        Public Sub sub商品_Clear_All()
            ' Resets every field to its default, so results of an earlier lookup do not survive a
            ' failed one.
            mudtSYOHN(0) = New SYOHNData
        End Sub

        ' 機能: 商品取得（該当なしは False）
        Public Function fnc商品_get() As Boolean
            ' With lock 0 and mintTENPO 5 the query uses tenpo 0; with lock 1 it uses tenpo 5.
            Dim intTenpo As Integer = IIf(mintSyohnTenpoLock = 0, 0, mudtSYOHN(0).mintTENPO)
            Dim drw As DataRow = clsCommDB.mclsCommDB.pfcSelect(mcnnMate, "SELECT name, maker, hinban, colono, sizeno FROM syohn WHERE kaisya = @p0 AND tenpo = @p1 AND cd = @p2", mudtSYOHN(0).mintKAISYA, intTenpo, mudtSYOHN(0).mlngCD)
            ' On no match the result fields keep their previous values.
            If drw Is Nothing Then Return False
            mudtSYOHN(0).mstrNAME = drw("name")
            mudtSYOHN(0).mintMAKER = drw("maker")
            mudtSYOHN(0).mstrHINBAN = drw("hinban")
            mudtSYOHN(0).mintCOLONO = drw("colono")
            mudtSYOHN(0).mintSIZENO = drw("sizeno")
            Return True
        End Function

    End Class

End Namespace
