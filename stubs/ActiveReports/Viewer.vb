' Stand-in for the report engine (outside code that no package registry serves), written for this
' program: the preview control.
Namespace DataDynamics.ActiveReports

    ''' <summary>Shows a document's pages as read-only text, a rule of "=" between pages.</summary>
    Public Class Viewer
        Inherits System.Windows.Forms.TextBox

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            WordWrap = False
            TabStop = False
            ScrollBars = System.Windows.Forms.ScrollBars.Both
            BackColor = System.Drawing.Color.White
            Font = New System.Drawing.Font("IPAGothic", 9)
        End Sub

        Public WriteOnly Property Document As Document
            Set(ByVal value As Document)
                Text = String.Join(vbNewLine & New String("="c, 144) & vbNewLine, value.Pages.Select(Function(p) String.Join(vbNewLine, p)))
                [Select](0, 0)
            End Set
        End Property
    End Class

End Namespace
