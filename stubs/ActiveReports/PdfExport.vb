' Stand-in for the report engine (outside code that no package registry serves), written for this
' program: the PDF export, drawn with PDFsharp in the IPAGothic font of fonts-ipafont-gothic.
Namespace DataDynamics.ActiveReports.Export.Pdf

    ''' <summary>Writes each page's lines on an A4 landscape page; bookmarks become the outline.</summary>
    Public Class PdfExport

        Public Sub Export(ByVal doc As Document, ByVal strFileName As String)
            Dim pdf As New PdfSharp.Pdf.PdfDocument
            Dim fnt As PdfSharp.Drawing.XFont
            Dim pag As PdfSharp.Pdf.PdfPage
            Dim otls As PdfSharp.Pdf.PdfOutlineCollection

            '一度使ったリゾルバーは差し替えられない
            If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then
                PdfSharp.Fonts.GlobalFontSettings.FontResolver = New IpaFontResolver
            End If
            fnt = New PdfSharp.Drawing.XFont("IPAGothic", 9)
            For Each lst As List(Of String) In doc.Pages
                pag = pdf.AddPage
                pag.Width = PdfSharp.Drawing.XUnit.FromPoint(842)
                pag.Height = PdfSharp.Drawing.XUnit.FromPoint(595)
                Using gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pag)
                    For intI As Integer = 0 To lst.Count - 1
                        gfx.DrawString(lst(intI), fnt, PdfSharp.Drawing.XBrushes.Black, 40, 30 + intI * 11, PdfSharp.Drawing.XStringFormats.TopLeft)
                    Next
                End Using
            Next
            For Each bmk As KeyValuePair(Of Integer, String) In doc.Bookmarks
                otls = pdf.Outlines
                For Each strPart As String In bmk.Value.Split("\"c)
                    If otls.Count = 0 OrElse otls(otls.Count - 1).Title <> strPart Then
                        otls.Add(strPart, pdf.Pages(bmk.Key))
                    End If
                    otls = otls(otls.Count - 1).Outlines
                Next
            Next
            pdf.Save(strFileName)
        End Sub
    End Class

    ''' <summary>Gives PDFsharp ipag.ttf from the system font folder for every family asked.</summary>
    Friend Class IpaFontResolver
        Implements PdfSharp.Fonts.IFontResolver

        Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
            Return New PdfSharp.Fonts.FontResolverInfo("IPAGothic")
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
            Return IO.File.ReadAllBytes(IO.Directory.GetFiles("/usr/share/fonts", "ipag.ttf", IO.SearchOption.AllDirectories)(0))
        End Function
    End Class

End Namespace
