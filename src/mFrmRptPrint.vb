''' <summary>
''' Runs the report over gdtbMain and hands it on by gintPrintType: 1 preview in this form until it
''' is closed, 2 the printer (gstrPrinterNm, else the settings' printer), 3 the PDF file chosen in
''' gobjCommDB.mstrCSV_Write_File_Name. For 2 and 3 the form closes as soon as it is shown.
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mono ignores the close of a form while another modal form (here the print-range dialog) is
    ''' the active one, so a form that closes itself as it is shown would never return from
    ''' ShowDialog. Under Mono print and PDF therefore run here without a modal loop; the preview,
    ''' which the user closes, is shown modally as ever.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        If Type.GetType("Mono.Runtime") Is Nothing OrElse ModMT2142_Main.gintPrintType = 1 Then Return MyBase.ShowDialog()
        Call mFrmRptPrint_Load(Me, EventArgs.Empty)
        Return DialogResult.OK
    End Function

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rptOut As RptMT2142_Out
        Dim pdfOut As DataDynamics.ActiveReports.Export.Pdf.PdfExport
        Dim vwrOut As DataDynamics.ActiveReports.Viewer

        ModMT2142_Main.gcntFP = ModMT2142_Main.gFrmプリント範囲.CntFP
        '印刷連番 1～999
        ModMT2142_Main.gobjCommDB.mintPrintSEQ_999 = ModMT2142_Main.gobjCommDB.mintPrintSEQ_999 Mod 999 + 1

        ' The report reads gdtbMain's row count when it is built, so it is built here, not in New.
        rptOut = New RptMT2142_Out
        rptOut.Run()

        Select Case ModMT2142_Main.gintPrintType
            Case 1  'プレビュー
                Me.Text = ModMT2142_Main.gHeaderTitle
                Me.Size = New Size(1200, 800)
                Me.WindowState = FormWindowState.Maximized
                vwrOut = New DataDynamics.ActiveReports.Viewer
                vwrOut.Dock = DockStyle.Fill
                vwrOut.Document = rptOut.Document
                Me.Controls.Add(vwrOut)
            Case 2  '即印字
                If ModMT2142_Main.gstrPrinterNm <> "" Then
                    rptOut.Document.Print(ModMT2142_Main.gstrPrinterNm)
                Else
                    rptOut.Document.Print(ModMT2142_Main.gstrIniプリンター)
                End If
            Case 3  'ＰＤＦ
                pdfOut = New DataDynamics.ActiveReports.Export.Pdf.PdfExport
                pdfOut.Export(rptOut.Document, ModMT2142_Main.gobjCommDB.mstrCSV_Write_File_Name)
        End Select
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If ModMT2142_Main.gintPrintType <> 1 Then
            Me.Close()
        End If
    End Sub

End Class
