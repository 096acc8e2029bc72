' Stand-in for the report engine (outside code that no package registry serves), written for this
' program. Printing is a stand-in for the device too: Print drives no printer but writes the pages
' as a UTF-8 text file named after the printer into the folder that the environment variable
' MT2142_SPOOL names (the system temp folder when it is unset).
Namespace DataDynamics.ActiveReports

    ''' <summary>The run's pages, each a list of text lines, and the bookmarks by page index.</summary>
    Public Class Document
        Public ReadOnly Pages As New List(Of List(Of String))
        Public ReadOnly Bookmarks As New List(Of KeyValuePair(Of Integer, String))

        ''' <summary>Pages are parted by form feeds; an empty name stands for the default printer.</summary>
        Public Sub Print(ByVal strPrinterName As String)
            Dim strDir As String = Environment.GetEnvironmentVariable("MT2142_SPOOL")

            If String.IsNullOrEmpty(strDir) Then strDir = IO.Path.GetTempPath
            If strPrinterName = "" Then strPrinterName = "default"
            IO.Directory.CreateDirectory(strDir)
            IO.File.WriteAllText(IO.Path.Combine(strDir, String.Join("_", strPrinterName.Split(IO.Path.GetInvalidFileNameChars)) & ".txt"),
                                 String.Join(vbFormFeed, Pages.Select(Function(p) String.Join(vbNewLine, p) & vbNewLine)))
        End Sub
    End Class

End Namespace
