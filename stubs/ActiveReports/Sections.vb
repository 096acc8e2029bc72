' Stand-in for the report engine (outside code that no package registry serves), written for this
' program: the report sections and the controls laid on them.
Namespace DataDynamics.ActiveReports

    Public Enum SummaryType
        None
        SubTotal
        PageCount
    End Enum

    ''' <summary>Group: counted within SummaryGroup's group; All: over the whole report.</summary>
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Enum NewPage
        None
        Before
    End Enum

    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum

    Public Class Section
        Public Name As String
        Public Visible As Boolean = True
        Public BackColor As System.Drawing.Color
        ''' <summary>Controls in layout order.</summary>
        Public ReadOnly Controls As New List(Of ARControl)
        Friend mstrBookmark As String

        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>The text stands for the section in the document map; "\" nests it under the part before.</summary>
        Public Sub AddBookmark(ByVal strText As String)
            mstrBookmark = strText
        End Sub

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' One text line for each Top of the shown controls, each control at the column its Left
        ''' gives (12 columns an inch; a full-width character takes two). Blank lines are dropped.
        ''' </summary>
        Friend Function fncLines() As List(Of String)
            Dim lst As New List(Of String)
            Dim sb As System.Text.StringBuilder
            Dim intW As Integer
            Dim intCol As Integer
            Dim str As String

            For Each grp In Controls.Where(Function(c) c.Visible).GroupBy(Function(c) c.Top).OrderBy(Function(g) g.Key)
                sb = New System.Text.StringBuilder
                intW = 0
                For Each ctl As ARControl In grp.OrderBy(Function(c) c.Left)
                    str = ctl.fncText()
                    intCol = ARControl.fncCol(ctl.Left)
                    If intCol < intW Then intCol = intW + If(TypeOf ctl Is Line, 0, 1)  '前の文字にかぶるときは詰める
                    sb.Append(" "c, intCol - intW).Append(str)
                    intW = intCol + ARControl.fncWidth(str)
                Next
                If sb.ToString.Trim <> "" Then lst.Add(sb.ToString.TrimEnd)
            Next
            Return lst
        End Function
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        ''' <summary>The field whose change starts a new group.</summary>
        Public DataField As String
        Public NewPage As NewPage
        ''' <summary>Printed again at the top of each page the group runs on to.</summary>
        Public RepeatOnPage As Boolean
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    ''' <summary>Left, Top and Width are in inches.</summary>
    Public Class ARControl
        Public Name As String
        Public Text As String = ""
        Public Visible As Boolean = True
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public DataField As String = ""
        Public Alignment As TextAlignment

        Friend Overridable Function fncText() As String
            Dim intPad As Integer = fncCol(Left + Width) - fncCol(Left) - fncWidth(Text)

            If intPad <= 0 Or Alignment = TextAlignment.Left Then Return Text
            If Alignment = TextAlignment.Center Then intPad = intPad \ 2
            Return Space(intPad) & Text
        End Function

        Friend Shared Function fncCol(ByVal sngInch As Single) As Integer
            Return CInt(sngInch * 12)
        End Function

        Friend Shared Function fncWidth(ByVal str As String) As Integer
            Return str.Sum(Function(c) If(AscW(c) < &H100 Or (AscW(c) >= &HFF61 And AscW(c) <= &HFF9F), 1, 2))
        End Function
    End Class

    Public Class TextBox
        Inherits ARControl
        Public SummaryType As SummaryType
        Public SummaryRunning As SummaryRunning
        ''' <summary>Name of the GroupHeader whose group the summary covers.</summary>
        Public SummaryGroup As String = ""
        Public OutputFormat As String = ""
        Friend mdecSum As Decimal
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class Line
        Inherits ARControl

        Friend Overrides Function fncText() As String
            Return New String("-"c, fncCol(Left + Width) - fncCol(Left))
        End Function
    End Class

End Namespace
