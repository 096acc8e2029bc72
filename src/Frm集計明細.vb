Namespace Global.Frm集計明細

    ''' <summary>
    ''' Query form for the sales summary table urtzm. The caller sets the parameters and calls
    ''' ShowDialog; Load runs the query into a new gudtOutTable_1 and closes the form at once, so it
    ''' is never seen.
    ''' </summary>
    Public Class Frm集計明細
        Inherits System.Windows.Forms.Form

        Public Structure 基本Para
            ''' <summary>-1: not grouped; otherwise the key's place in GROUP BY and ORDER BY.</summary>
            Dim intGroup As Integer
            Dim blnWhereFlag As Boolean
            Dim lngFrom As Long
            Dim lngTo As Long
        End Structure

        Public Structure 取得Para
            Dim blnGetFlag As Boolean
        End Structure

        Public Structure ヒントPara
            Dim strHinto As String
        End Structure

        Public gcnnMate As NpgsqlConnection
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gPara基本(20) As 基本Para
        Public gPara取得(52) As 取得Para
        Public gPara明細(16) As 取得Para
        Public gParaヒント(4) As ヒントPara
        Public gudtOutTable_1 As DataTable

        ' gPara基本・gPara明細 の添字 → urtzm の列（"" は未使用）
        Private mstr基本列() As String = {"", "ymd", "", "tenpo", "dbnri", "bunri", "bumon", "siire", "maker", "class", "syohn", "tanto", "tokui", "", "", "report", "", "", "", "itaku", "regi"}
        Private mstr明細列() As String = {"", "kosu", "urkei", "", "dkei", "", "", "", "", "", "", "", "", "kosu_s", "urkei_s", "", "dkei_s"}

        Public Sub New()
            Me.Opacity = 0
            Me.ShowInTaskbar = False
            Me.FormBorderStyle = FormBorderStyle.None
            Me.Size = New Size(1, 1)
            Call subPara_new()
        End Sub

        ' 機能: パラメータ初期化
        Public Sub subPara_new()
            Dim intI As Integer

            gPara基本 = New 基本Para(20) {}
            gPara取得 = New 取得Para(52) {}
            gPara明細 = New 取得Para(16) {}
            gParaヒント = New ヒントPara(4) {}
            For intI = 0 To 20
                gPara基本(intI).intGroup = -1
            Next
            For intI = 0 To 4
                gParaヒント(intI).strHinto = ""
            Next
        End Sub

        ''' <summary>
        ''' Mono ignores the close of a form while another modal form (here the print-range dialog) is
        ''' the active one, so a form that closes itself in Load would never return from ShowDialog.
        ''' Under Mono the query therefore runs here without a modal loop; under .NET as ever.
        ''' </summary>
        Public Shadows Function ShowDialog() As DialogResult
            If Type.GetType("Mono.Runtime") Is Nothing Then Return MyBase.ShowDialog()
            Call Frm集計明細_Load(Me, EventArgs.Empty)
            Return DialogResult.OK
        End Function

        ' 機能: 集計（通常売上 urtzm）を gudtOutTable_1 へ
        Private Sub Frm集計明細_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim lstSelect As New System.Collections.Generic.List(Of String)
            Dim lstWhere As New System.Collections.Generic.List(Of String)
            Dim lstGroup As New System.Collections.Generic.List(Of String)
            Dim strSQL As String
            Dim intG As Integer
            Dim intI As Integer

            Try
                Using cmdSel As New NpgsqlCommand("", gcnnMate)
                    '集計キー（グループ順）
                    For intG = 0 To 20
                        For intI = 1 To 20
                            If gPara基本(intI).intGroup = intG And mstr基本列(intI) <> "" Then
                                lstSelect.Add(mstr基本列(intI) & " AS ""G" & UCase(mstr基本列(intI)) & """")
                                lstGroup.Add(mstr基本列(intI))
                            End If
                        Next
                    Next

                    For intI = 1 To 16
                        If gPara明細(intI).blnGetFlag = True And mstr明細列(intI) <> "" Then
                            lstSelect.Add("COALESCE(SUM(" & mstr明細列(intI) & "), 0) AS ""URIALL_S_" & UCase(mstr明細列(intI)) & """")
                        End If
                    Next

                    For intI = 1 To 20
                        If gPara基本(intI).blnWhereFlag = True And mstr基本列(intI) <> "" Then
                            lstWhere.Add(mstr基本列(intI) & " BETWEEN @f" & intI & " AND @t" & intI)
                            cmdSel.Parameters.AddWithValue("f" & intI, gPara基本(intI).lngFrom)
                            cmdSel.Parameters.AddWithValue("t" & intI, gPara基本(intI).lngTo)
                        End If
                    Next

                    strSQL = "SELECT" & gParaヒント(4).strHinto & " " & String.Join(", ", lstSelect) & " FROM urtzm"
                    If lstWhere.Count > 0 Then strSQL &= " WHERE " & String.Join(" AND ", lstWhere)
                    If lstGroup.Count > 0 Then strSQL &= " GROUP BY " & String.Join(", ", lstGroup) & " ORDER BY " & String.Join(", ", lstGroup)
                    cmdSel.CommandText = strSQL

                    gudtOutTable_1 = New DataTable
                    Using adpSel As New NpgsqlDataAdapter(cmdSel)
                        adpSel.Fill(gudtOutTable_1)
                    End Using
                End Using
            Finally
                If Me.Modal Then Me.Close()
            End Try
        End Sub

    End Class

End Namespace
