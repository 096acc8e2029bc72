''' <summary>
''' Print-range dialog. The start form fills the definition arrays, header and key panel and shows
''' it modally; Load lays the items out from the definitions, and every function key is handed
''' back through Frmプリント範囲_Out.
''' </summary>
Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised by subKey処理 with the key number 1 to 24 after its own handling, so a handler can read
    ''' mblnChk_Cancel, mblnERR_On and glngIni担当者 as that key left them.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal intKey As Integer)
    ''' <summary>
    ''' Raised once the form is shown, after Load has laid out the items and set the focus.
    ''' </summary>
    Public Event Frmプリント範囲_ShownGo()

    Public CntHP As New cntHP
    Public WithEvents CntFP As New cntFP
    ''' <summary>
    ''' Entries 1 to 24 enable the function keys: subKey処理 ignores a key whose entry is False, and
    ''' subFkey_Function copies the array to the key panel. Entry 0 is not read here.
    ''' </summary>
    Public Fkey(24) As Boolean
    ''' <summary>
    ''' Set only by key 3 in subKey処理; nothing in this class clears it.
    ''' </summary>
    Public mblnChk_Cancel As Boolean
    ''' <summary>
    ''' True when the last checking key found a bad input; keys 1, 3 and 13 leave it as it was.
    ''' </summary>
    Public mblnERR_On As Boolean
    ''' <summary>
    ''' Copy of the module's 担当者 taken in Load; key 13 may replace it and show it in header slot 8,
    ''' but never writes it back to the module.
    ''' </summary>
    Public glngIni担当者 As Long
    ''' <summary>
    ''' Load and the checks read entries 1 to 23; entry 3 is the date item whose To box follows
    ''' rbn2_6.
    ''' </summary>
    Friend gudt項目Data() As 項目Data
    Friend gudtチェックボックス項目Data() As チェック項目Data
    Friend gudtラジオボックス項目Data() As チェック項目Data
    Friend gudtCommandData() As CommandData
    Public mstr画面定義_File As String
    Public mcnnMate As NpgsqlConnection
    Public gobjCommDB As clsCommDB.mclsCommDB

    ''' <summary>
    ''' The constructor uses this label as item 2's name label instead of creating a new one.
    ''' </summary>
    Public lbl年月 As New Label

    Public txt店舗From As New NnsTextBox.NnsTextBox
    Public txt店舗To As New NnsTextBox.NnsTextBox
    Public txt年月From As New NnsTextBox.NnsTextBox
    Public txt年月To As New NnsTextBox.NnsTextBox
    Public txt日付From As New NnsTextBox.NnsTextBox
    Public txt日付To As New NnsTextBox.NnsTextBox
    Public txt大分類From As New NnsTextBox.NnsTextBox
    Public txt大分類To As New NnsTextBox.NnsTextBox
    Public txt分類From As New NnsTextBox.NnsTextBox
    Public txt分類To As New NnsTextBox.NnsTextBox
    Public txt部門From As New NnsTextBox.NnsTextBox
    Public txt部門To As New NnsTextBox.NnsTextBox
    Public txt仕入先From As New NnsTextBox.NnsTextBox
    Public txt仕入先To As New NnsTextBox.NnsTextBox
    Public txtメーカーFrom As New NnsTextBox.NnsTextBox
    Public txtメーカーTo As New NnsTextBox.NnsTextBox
    Public txt商品From As New NnsTextBox.NnsTextBox
    Public txt商品To As New NnsTextBox.NnsTextBox
    Public txt得意先From As New NnsTextBox.NnsTextBox
    Public txt得意先To As New NnsTextBox.NnsTextBox
    Public txt担当者From As New NnsTextBox.NnsTextBox
    Public txt担当者To As New NnsTextBox.NnsTextBox
    Public txtクラスFrom As New NnsTextBox.NnsTextBox
    Public txtクラスTo As New NnsTextBox.NnsTextBox
    Public txt委託From As New NnsTextBox.NnsTextBox
    Public txt委託To As New NnsTextBox.NnsTextBox
    Public txtレポートFrom As New NnsTextBox.NnsTextBox
    Public txtレポートTo As New NnsTextBox.NnsTextBox
    Public txtレジFrom As New NnsTextBox.NnsTextBox
    Public txtレジTo As New NnsTextBox.NnsTextBox
    Public txt品番From As New NnsTextBox.NnsTextBox
    Public txt品番to As New NnsTextBox.NnsTextBox
    Public txtカラーFrom As New NnsTextBox.NnsTextBox
    Public txtカラーTo As New NnsTextBox.NnsTextBox
    Public txtサイズFrom As New NnsTextBox.NnsTextBox
    Public txtサイズTo As New NnsTextBox.NnsTextBox
    Public txt季節From As New NnsTextBox.NnsTextBox
    Public txt季節To As New NnsTextBox.NnsTextBox
    Public txt年月日From As New NnsTextBox.NnsTextBox
    Public txt年月日To As New NnsTextBox.NnsTextBox
    Public txt年月日２From As New NnsTextBox.NnsTextBox
    Public txt年月日２To As New NnsTextBox.NnsTextBox
    Public txt年月日３From As New NnsTextBox.NnsTextBox
    Public txt年月日３To As New NnsTextBox.NnsTextBox
    Public txt年月日４From As New NnsTextBox.NnsTextBox
    Public txt年月日４To As New NnsTextBox.NnsTextBox

    Public chk1_1 As New CheckBox
    Public chk1_2 As New CheckBox
    Public rbn1_1 As New RadioButton
    Public rbn1_2 As New RadioButton
    Public rbn1_3 As New RadioButton
    Public rbn1_4 As New RadioButton
    Public rbn2_1 As New RadioButton
    Public rbn2_2 As New RadioButton
    Public rbn2_3 As New RadioButton
    Public rbn2_4 As New RadioButton
    Public rbn2_5 As New RadioButton
    ''' <summary>
    ''' WithEvents so its CheckedChanged can show or hide the end-date box.
    ''' </summary>
    Public WithEvents rbn2_6 As New RadioButton
    Public rbn3_1 As New RadioButton
    Public rbn3_2 As New RadioButton
    Public rbn3_3 As New RadioButton
    Public rbn3_4 As New RadioButton

    ''' <summary>Indexed by item number 1–23, as gudt項目Data.</summary>
    Private mtxtFrom() As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Slot 0 is Nothing in both box arrays, so item numbers index them directly.
    ''' </summary>
    Private mtxtTo() As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Name labels and "～" separators, indexed 1 to 23 like the boxes; slot 0 stays empty.
    ''' </summary>
    Private mlblName(23) As Label
    Private mlblKara(23) As Label

    Private mgbxChk1 As New GroupBox
    Private mgbxRbn1 As New GroupBox
    Private mgbxRbn2 As New GroupBox
    Private mgbxRbn3 As New GroupBox

    Public Sub New()
        Dim intI As Integer

        Me.ClientSize = New Size(1024, 712)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True

        ' The order fixes the item numbers: 1 store, 2 year-month, 3 date, 20 to 23 the four 年月日
        ' boxes. fnc項目チェック relies on 2, 3 and 20 to 23 being the date items.
        mtxtFrom = New NnsTextBox.NnsTextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, _
            txt分類From, txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, _
            txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, _
            txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
        mtxtTo = New NnsTextBox.NnsTextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, _
            txt分類To, txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, _
            txtクラスTo, txt委託To, txtレポートTo, txtレジTo, txt品番to, txtカラーTo, txtサイズTo, _
            txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}

        CntHP.Dock = DockStyle.Top
        CntFP.Dock = DockStyle.Bottom
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)

        ' Every item gets its label, boxes and handlers whether it is used or not; sub項目配置 in Load
        ' hides the unused ones.
        For intI = 1 To 23
            If intI = 2 Then
                mlblName(intI) = lbl年月
            Else
                mlblName(intI) = New Label
            End If
            mlblKara(intI) = New Label
            mlblKara(intI).Text = "～"
            ' The Tag carries the item number, so subTxt_Enter can find the guidance text from
            ' whichever box got the focus.
            mtxtFrom(intI).Tag = intI
            mtxtTo(intI).Tag = intI
            AddHandler mtxtFrom(intI).Enter, AddressOf subTxt_Enter
            AddHandler mtxtTo(intI).Enter, AddressOf subTxt_Enter
            Me.Controls.AddRange(New Control() {mlblName(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI)})
        Next

        mgbxChk1.Controls.AddRange(New Control() {chk1_1, chk1_2})
        mgbxRbn1.Controls.AddRange(New Control() {rbn1_1, rbn1_2, rbn1_3, rbn1_4})
        mgbxRbn2.Controls.AddRange(New Control() {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6})
        mgbxRbn3.Controls.AddRange(New Control() {rbn3_1, rbn3_2, rbn3_3, rbn3_4})
        Me.Controls.AddRange(New Control() {mgbxChk1, mgbxRbn1, mgbxRbn2, mgbxRbn3})
    End Sub

    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intI As Integer
        Dim strDate As String

        ' Taken on each Load, so a 担当者 typed with key 13 earlier is replaced by the module's
        ' value.
        glngIni担当者 = ModMT2142_Main.glngIni担当者

        For intI = 1 To 23
            Call sub項目配置(intI)
        Next

        'DB日付（yyyymmdd）を年月・日付へ
        strDate = Format(ModMT2142_Main.gintSTART_Date, "00000000")
        ' This runs after sub項目配置, so it overwrites the definition's initial values for items 2
        ' and 3. The eight digits split as four for the year, then two for the month and two for
        ' the day, and From and To start equal.
        txt年月From.Text = strDate.Substring(0, 4) & "/" & strDate.Substring(4, 2)
        txt年月To.Text = txt年月From.Text
        txt日付From.Text = txt年月From.Text & "/" & strDate.Substring(6, 2)
        txt日付To.Text = txt日付From.Text

        '処理店舗固定
        If ModMT2142_Main.gintIni処理店舗 <> 99999 Then
            ' Only the From box is locked to the fixed store; the To box stays editable.
            txt店舗From.Text = ModMT2142_Main.gintIni処理店舗
            txt店舗From.Enabled = False
        End If

        ' Only check-box definition 1 is used; radio definitions 1 to 3 map to the three radio
        ' groups in order.
        Call subグループ配置(mgbxChk1, gudtチェックボックス項目Data(1), New ButtonBase() {chk1_1, chk1_2})
        Call subグループ配置(mgbxRbn1, gudtラジオボックス項目Data(1), New ButtonBase() {rbn1_1, rbn1_2, rbn1_3, rbn1_4})
        Call subグループ配置(mgbxRbn2, gudtラジオボックス項目Data(2), New ButtonBase() {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6})
        Call subグループ配置(mgbxRbn3, gudtラジオボックス項目Data(3), New ButtonBase() {rbn3_1, rbn3_2, rbn3_3, rbn3_4})

        ' This must follow the group layout, because the end date depends on whether rbn2_6 was
        ' ticked by its definition.
        Call sub日付To表示()

        '最初の入力項目
        For intI = 1 To 23
            ' Focus goes to the first shown item, by item number, whose From box is enabled, so a
            ' locked store box is skipped; if none qualifies, the default focus stands.
            If gudt項目Data(intI).mintFlag = 1 And mtxtFrom(intI).Enabled = True Then
                Me.ActiveControl = mtxtFrom(intI)
                Exit For
            End If
        Next
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub

    ''' <summary>
    ''' One item row: the label at (mintPosX, mintPosY), the From box after a fixed label column,
    ''' then "～" and the To box when mintToTxtFlag is 1. Hidden when mintFlag is not 1.
    ''' </summary>
    Private Sub sub項目配置(ByVal intI As Integer)
        Dim blnShow As Boolean
        Dim intW As Integer

        With gudt項目Data(intI)
            blnShow = (.mintFlag = 1)
            mlblName(intI).Visible = blnShow
            mtxtFrom(intI).Visible = blnShow
            mlblKara(intI).Visible = blnShow And .mintToTxtFlag = 1
            mtxtTo(intI).Visible = mlblKara(intI).Visible
            ' MaxLength and the initial values are set even for hidden items; the Long values go
            ' in as text, so 0 shows as "0".
            mtxtFrom(intI).MaxLength = .mintNnsMaxByte
            mtxtTo(intI).MaxLength = .mintNnsMaxByte
            mtxtFrom(intI).Text = .mlngInitFrom
            mtxtTo(intI).Text = .mlngInitTo
            ' Hidden items keep their old position and tab order; only shown items are laid out.
            If blnShow = False Then Exit Sub

            ' Box width is 14 pixels plus 9 per allowed byte: 5 bytes give 14 + 45 = 59, putting
            ' "～" at PosX + 183 and the To box at PosX + 205.
            intW = 14 + .mintNnsMaxByte * 9
            mlblName(intI).Text = .mstrName.Trim()
            mlblName(intI).SetBounds(.mintPosX, .mintPosY + 3, 118, 20)
            mtxtFrom(intI).SetBounds(.mintPosX + 120, .mintPosY, intW, 22)
            mlblKara(intI).SetBounds(.mintPosX + 124 + intW, .mintPosY + 3, 20, 20)
            mtxtTo(intI).SetBounds(.mintPosX + 146 + intW, .mintPosY, intW, 22)
            ' From gets twice mintIndex and To the next number, so each pair stays adjacent in tab
            ' order.
            mtxtFrom(intI).TabIndex = .mintIndex * 2
            mtxtTo(intI).TabIndex = .mintIndex * 2 + 1
        End With
    End Sub

    ''' <summary>
    ''' A group box and its check boxes or radio buttons from one definition; choice positions are
    ''' inside the group box.
    ''' </summary>
    Private Sub subグループ配置(ByVal gbx As GroupBox, ByVal udt As チェック項目Data, ByVal btn() As ButtonBase)
        ' The six choices are unpacked into arrays so the loop can index them; a group with four
        ' buttons reads only the first four.
        Dim blnFlag() As Boolean = {udt.mblnchkNm1Flag, udt.mblnchkNm2Flag, udt.mblnchkNm3Flag, udt.mblnchkNm4Flag, udt.mblnchkNm5Flag, udt.mblnchkNm6Flag}
        Dim intX() As Integer = {udt.mintchkNm1_X, udt.mintchkNm2_X, udt.mintchkNm3_X, udt.mintchkNm4_X, udt.mintchkNm5_X, udt.mintchkNm6_X}
        Dim intY() As Integer = {udt.mintchkNm1_Y, udt.mintchkNm2_Y, udt.mintchkNm3_Y, udt.mintchkNm4_Y, udt.mintchkNm5_Y, udt.mintchkNm6_Y}
        Dim strNm() As String = {udt.mstrchkNm1, udt.mstrchkNm2, udt.mstrchkNm3, udt.mstrchkNm4, udt.mstrchkNm5, udt.mstrchkNm6}
        Dim blnChk() As Boolean = {udt.mblnchkNm1_Chk, udt.mblnchkNm2_Chk, udt.mblnchkNm3_Chk, udt.mblnchkNm4_Chk, udt.mblnchkNm5_Chk, udt.mblnchkNm6_Chk}
        Dim intI As Integer

        gbx.Text = Trim(udt.mstrGbxNm)
        gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
        gbx.Visible = (udt.mintFlag = 1)

        For intI = 0 To btn.Length - 1
            btn(intI).Text = Trim(strNm(intI))
            btn(intI).SetBounds(intX(intI), intY(intI), 130, 24)
            btn(intI).Visible = blnFlag(intI)
            ' Check boxes take the tick as given, even False. A radio button is only ever set
            ' True, so when several are marked in one group, the last one set ends ticked.
            If TypeOf btn(intI) Is CheckBox Then
                CType(btn(intI), CheckBox).Checked = blnChk(intI)
            ElseIf blnChk(intI) = True Then
                CType(btn(intI), RadioButton).Checked = True
            End If
        Next
    End Sub

    '期間指定のときだけ終了日付を表示
    Private Sub sub日付To表示()
        ' Whenever the end-date box is hidden, fnc入力チェック skips checking it as well.
        txt日付To.Visible = (gudt項目Data(3).mintFlag = 1 And rbn2_6.Checked)
        mlblKara(3).Visible = txt日付To.Visible
    End Sub

    Private Sub rbn2_6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbn2_6.CheckedChanged
        Call sub日付To表示()
    End Sub

    Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Tag set in the constructor gives the item number, whose first memo becomes the
        ' message shown through cntsubFP_Disp(5).
        CntFP.mcntFPstrMsg = gudt項目Data(CInt(CType(sender, Control).Tag)).mstrMemo1.Trim()
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim intKey As Integer

        ' Only F1 to F12 are taken here; KeyPreview lets the form see them before the focused box
        ' does.
        If e.KeyCode < Keys.F1 Or e.KeyCode > Keys.F12 Then Exit Sub
        ' Shift moves a key to the second bank: Shift+F5 gives 5 + 12 = 17.
        intKey = e.KeyCode - Keys.F1 + 1
        If e.Shift = True Then intKey = intKey + 12
        ' Marking the key handled stops the focused box from also acting on the function key.
        e.Handled = True
        e.SuppressKeyPress = True
        Call subKey処理(intKey)
    End Sub

    ''' <summary>
    ''' Clicks on the key panel go through the same handling as the keyboard.
    ''' </summary>
    Private Sub CntFP_cntFP_KeyClick(ByVal intKey As Integer) Handles CntFP.cntFP_KeyClick
        Call subKey処理(intKey)
    End Sub

    ''' <summary>
    ''' Key 1 to 24. Key 3 (中止) marks the cancel, key 13 asks for the 担当者 first, key 1 goes out as it
    ''' is; every other key checks the inputs into mblnERR_On. The key is then raised in every case.
    ''' </summary>
    Private Sub subKey処理(ByVal intKey As Integer)
        ' A disabled key does nothing and raises nothing.
        If Fkey(intKey) = False Then Exit Sub

        Select Case intKey
            Case 1
            Case 3
                mblnChk_Cancel = True
            Case 13
                Call sub担当者入力()
            Case Else
                ' A failed check still raises the key, so the handler must test mblnERR_On; the
                ' focus is already on the bad box.
                mblnERR_On = Not fnc入力チェック()
        End Select

        RaiseEvent Frmプリント範囲_Out(intKey)
    End Sub

    Private Sub sub担当者入力()
        Dim strIn As String

        ' The default shown is the current number padded to five digits, so 42 shows as 00042.
        strIn = Trim(InputBox("担当者番号を入力してください。　０－９９９９９", Me.Text, Format(glngIni担当者, "00000")))
        ' Cancel, an empty answer, any non-digit or more than five digits leaves the 担当者
        ' unchanged, with no message; 0 to 99999 are accepted.
        If strIn = "" Or strIn Like "*[!0-9]*" Or Len(strIn) > 5 Then Exit Sub

        glngIni担当者 = CLng(strIn)
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
        CntHP.mcntHP_Disp()
    End Sub

    ''' <summary>
    ''' Checks every shown box: codes are digits, the year-month yyyy/MM, dates yyyy/MM/dd real
    ''' dates, none empty. The first failing box gets its guidance on the message line and the focus.
    ''' </summary>
    Private Function fnc入力チェック() As Boolean
        Dim intI As Integer

        ' Items are checked in item-number order, not tab order, so the lowest-numbered bad item
        ' gets the focus.
        For intI = 1 To 23
            If gudt項目Data(intI).mintFlag = 1 Then
                If fnc項目チェック(intI, mtxtFrom(intI)) = False Then Return False
                ' Item 3 checks its To box only while rbn2_6 shows it, whatever its To flag; the
                ' other items follow mintToTxtFlag.
                If (intI = 3 And rbn2_6.Checked) Or (intI <> 3 And gudt項目Data(intI).mintToTxtFlag = 1) Then
                    If fnc項目チェック(intI, mtxtTo(intI)) = False Then Return False
                End If
            End If
        Next
        Return True
    End Function

    Private Function fnc項目チェック(ByVal intI As Integer, ByVal txt As NnsTextBox.NnsTextBox) As Boolean
        Dim strText As String = Trim(txt.Text)
        Dim datWork As Date
        Dim blnOK As Boolean

        Select Case intI
            Case 2 '年月
                ' The year-month gets day 01 added so the date parser can judge it; a month of 13
                ' fails.
                blnOK = Date.TryParseExact(strText & "/01", "yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, datWork)
            Case 3, 20, 21, 22, 23 '日付
                ' InvariantCulture fixes "/" as the separator, so the boxes must hold yyyy/MM/dd
                ' exactly, as Load writes them.
                blnOK = Date.TryParseExact(strText, "yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, datWork)
            Case Else
                ' Other items need at least one character and digits only; signs and inner spaces
                ' fail.
                blnOK = strText <> "" And Not strText Like "*[!0-9]*"
        End Select

        ' An empty box fails like a bad one and gets the same memo text and focus.
        If blnOK = False Then
            CntFP.mcntFPstrMsg = gudt項目Data(intI).mstrMemo1.Trim()
            CntFP.cntsubFP_Disp(5)
            txt.Focus()
        End If
        Return blnOK
    End Function

    Public Sub subFkey_Function()
        Dim intI As Integer
        ' Call this after changing Fkey, so the panel shows the same keys that subKey処理 accepts.
        For intI = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

End Class
