' Stand-in for the report engine (outside code that no package registry serves), written for this
' program: it loads the layout, fetches the rows, breaks the groups, sums the totals and lays the
' sections out as pages of text lines.
Namespace DataDynamics.ActiveReports

    ''' <summary>
    ''' An unbound report. Run raises DataInitialize once and FetchData until EOF; each fetched row
    ''' closes the groups whose key changed (footers inner first, with the previous row's values),
    ''' opens the new ones and prints the detail. Summary and page boxes are filled before Format.
    ''' </summary>
    Public Class ActiveReport

        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean = True
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Document As New Document

        ''' <summary>
        ''' Pages here break after a fixed 48 text lines; the real engine breaks pages by the
        ''' printed height of the sections against the paper size.
        ''' </summary>
        Private Const mintPageLines As Integer = 48     '1頁の行数
        Private mlstSections As New List(Of Section)
        Private mdicVals As Dictionary(Of String, Object)   '描画中の区分が使う行の値
        Private mlstPage As List(Of String)
        Private mintPageNo As Integer
        Private mdicGrpPage As New Dictionary(Of String, Integer)   'グループの開始頁

        ''' <summary>Builds the sections and controls from the layout embedded in typ's assembly.</summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
            Dim xdc As New System.Xml.XmlDocument
            Dim sec As Section

            xdc.Load(typ.Assembly.GetManifestResourceStream(strResource))
            For Each xsec As System.Xml.XmlElement In xdc.DocumentElement.SelectNodes("*")
                sec = fncNew(xsec)
                For Each xctl As System.Xml.XmlElement In xsec.SelectNodes("*")
                    sec.Controls.Add(fncNew(xctl))
                Next
                mlstSections.Add(sec)
            Next
        End Sub

        ''' <summary>Makes the element's type and sets each attribute on the public field of that name.</summary>
        Private Function fncNew(ByVal xel As System.Xml.XmlElement) As Object
            Dim obj As Object = Activator.CreateInstance(Type.GetType("DataDynamics.ActiveReports." & xel.Name))
            Dim fld As System.Reflection.FieldInfo

            For Each att As System.Xml.XmlAttribute In xel.Attributes
                fld = obj.GetType.GetField(att.Name)
                If fld.FieldType.IsEnum Then
                    fld.SetValue(obj, [Enum].Parse(fld.FieldType, att.Value))
                Else
                    fld.SetValue(obj, Convert.ChangeType(att.Value, fld.FieldType, Globalization.CultureInfo.InvariantCulture))
                End If
            Next
            Return obj
        End Function

        Public ReadOnly Property Sections(ByVal strName As String) As Section
            Get
                Return mlstSections.Find(Function(s) s.Name = strName)
            End Get
        End Property

        Public Sub Run()
            Dim lstHdr As List(Of GroupHeader) = mlstSections.OfType(Of GroupHeader).ToList
            ' 内側のグループから並ぶので、逆順にすると lstHdr と同じ添字で対になる
            Dim lstFtr As List(Of GroupFooter) = mlstSections.OfType(Of GroupFooter).Reverse.ToList
            Dim lstSum As List(Of TextBox) = mlstSections.SelectMany(Function(s) s.Controls.OfType(Of TextBox)).Where(Function(t) t.SummaryType = SummaryType.SubTotal).ToList
            Dim dicOld As Dictionary(Of String, Object) = Nothing
            Dim dicNew As Dictionary(Of String, Object)
            Dim args As FetchEventArgs
            Dim intBrk As Integer

            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Do
                args = New FetchEventArgs
                RaiseEvent FetchData(Me, args)
                If args.EOF Then Exit Do
                dicNew = Fields.ToDictionary(Function(f) f.Key, Function(f) f.Value.Value)

                ' 外側のグループが切れたら内側も切れる
                intBrk = lstHdr.FindIndex(Function(h) dicOld Is Nothing OrElse Not Object.Equals(fncVal(dicOld, h.DataField), fncVal(dicNew, h.DataField)))
                If intBrk >= 0 Then
                    If dicOld IsNot Nothing Then subFooters(lstFtr, intBrk, dicOld)
                    mdicVals = dicNew
                    For Each hdr As GroupHeader In lstHdr.Skip(intBrk)
                        For Each txt As TextBox In lstSum
                            If txt.SummaryGroup = hdr.Name Then txt.mdecSum = 0
                        Next
                        If hdr.NewPage = NewPage.Before AndAlso mlstPage IsNot Nothing Then subClosePage()
                        mdicGrpPage(hdr.Name) = mintPageNo + If(mlstPage Is Nothing, 1, 0)
                        subEmit(hdr)
                    Next
                End If

                mdicVals = dicNew
                For Each txt As TextBox In lstSum
                    txt.mdecSum += fncDec(fncVal(dicNew, txt.DataField))
                Next
                subEmit(mlstSections.OfType(Of Detail).First)
                dicOld = dicNew
            Loop
            If dicOld IsNot Nothing Then subFooters(lstFtr, 0, dicOld)
            If mlstPage IsNot Nothing Then subClosePage()
        End Sub

        Private Sub subFooters(ByVal lstFtr As List(Of GroupFooter), ByVal intBrk As Integer, ByVal dicOld As Dictionary(Of String, Object))
            mdicVals = dicOld
            For intI As Integer = lstFtr.Count - 1 To intBrk Step -1
                subEmit(lstFtr(intI))
            Next
        End Sub

        ''' <summary>Adds the section's lines, starting a page (with its page header) when needed.</summary>
        Private Sub subEmit(ByVal sec As Section)
            Dim lst As List(Of String) = fncFormat(sec)
            Dim blnOver As Boolean = mlstPage IsNot Nothing AndAlso mlstPage.Count + lst.Count > mintPageLines

            If lst.Count = 0 Then Exit Sub
            If blnOver Then subClosePage()
            If mlstPage Is Nothing Then
                mlstPage = New List(Of String)
                Document.Pages.Add(mlstPage)
                mintPageNo += 1
                mlstPage.AddRange(fncFormat(mlstSections.OfType(Of PageHeader).First))
                ' 続きの頁には開いているグループの見出しを繰り返す
                If blnOver Then
                    For Each hdr As GroupHeader In mlstSections.OfType(Of GroupHeader).Where(Function(h) h.RepeatOnPage)
                        mlstPage.AddRange(fncFormat(hdr))
                    Next
                End If
            End If
            If sec.mstrBookmark <> "" Then
                Document.Bookmarks.Add(New KeyValuePair(Of Integer, String)(Document.Pages.Count - 1, sec.mstrBookmark))
            End If
            mlstPage.AddRange(lst)
        End Sub

        Private Sub subClosePage()
            mlstPage.AddRange(fncFormat(mlstSections.OfType(Of PageFooter).First))
            mlstPage = Nothing
        End Sub

        ''' <summary>Fills the bound, summary and page boxes, raises Format, and lays out a shown section.</summary>
        Private Function fncFormat(ByVal sec As Section) As List(Of String)
            Dim txt As TextBox

            For Each ctl As ARControl In sec.Controls
                txt = TryCast(ctl, TextBox)
                If txt IsNot Nothing AndAlso txt.SummaryType = SummaryType.SubTotal Then
                    txt.Text = txt.mdecSum.ToString(txt.OutputFormat)
                ElseIf txt IsNot Nothing AndAlso txt.SummaryType = SummaryType.PageCount Then
                    If txt.SummaryRunning = SummaryRunning.All Then
                        txt.Text = CStr(mintPageNo)
                    Else
                        txt.Text = CStr(mintPageNo - mdicGrpPage(txt.SummaryGroup) + 1)
                    End If
                ElseIf ctl.DataField <> "" Then
                    ctl.Text = CStr(fncVal(mdicVals, ctl.DataField))
                End If
            Next
            sec.mstrBookmark = ""
            sec.subFormat()
            If sec.Visible = False Then Return New List(Of String)
            Return sec.fncLines()
        End Function

        Private Shared Function fncVal(ByVal dic As Dictionary(Of String, Object), ByVal strName As String) As Object
            Dim obj As Object = Nothing
            dic.TryGetValue(strName, obj)
            Return obj
        End Function

        ''' <summary>Number of a formatted value such as "1,234"; blank text counts as 0.</summary>
        Private Shared Function fncDec(ByVal obj As Object) As Decimal
            If obj Is Nothing OrElse CStr(obj).Trim = "" Then Return 0
            Return Decimal.Parse(CStr(obj), Globalization.NumberStyles.Any)
        End Function
    End Class

    Public Class FieldCollection
        Inherits Dictionary(Of String, Field)

        Public Overloads Sub Add(ByVal strName As String)
            MyBase.Add(strName, New Field)
        End Sub
    End Class

    Public Class Field
        Public Value As Object
    End Class

End Namespace
