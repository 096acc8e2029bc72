Namespace NnsTextBox
    ''' <summary>The input box used for every range item of the print-range dialog.</summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox
    End Class
End Namespace
