''' <summary>
''' Shift+F5 設定: the report's printer. OK stores the name as Xmlプリンター in the screen definition
''' file and shows it in header slot 11; Cancel changes nothing.
''' </summary>
Public Class FrmMT2142_設定
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its text is read on OK, trimmed, and becomes the new printer name.
    ''' </summary>
    Public cmbPrinter As New ComboBox
    Public btnOK As New Button
    Public btnCancel As New Button

    Public Sub New()
        Dim lblPrinter As New Label
        Dim strPrinter As String

        Me.Text = "設定"
        Me.ClientSize = New Size(420, 110)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent

        lblPrinter.Text = "プリンター:"
        lblPrinter.SetBounds(12, 20, 90, 20)
        '一覧にない名前も入力できる
        cmbPrinter.DropDownStyle = ComboBoxStyle.DropDown
        cmbPrinter.SetBounds(104, 16, 300, 24)
        For Each strPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbPrinter.Items.Add(strPrinter)
        Next
        ' The dialog starts from the printer name currently in use, which may be missing from the
        ' installed list.
        cmbPrinter.Text = ModMT2142_Main.gstrPrinterNm

        btnOK.Text = "OK"
        btnOK.SetBounds(224, 68, 86, 30)
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(318, 68, 86, 30)
        ' With DialogResult set, Cancel or Esc (through CancelButton) closes the dialog as Cancel
        ' and never touches the file.
        btnCancel.DialogResult = DialogResult.Cancel
        AddHandler btnOK.Click, AddressOf btnOK_Click
        AddHandler btnCancel.Click, AddressOf btnCancel_Click

        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblPrinter, cmbPrinter, btnOK, btnCancel})
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmMT2142.XmlData))
        Dim strFile As String
        Dim udtXml As mFrmMT2142.XmlData
        Dim objReader As System.IO.StreamReader
        Dim objWriter As System.IO.StreamWriter

        ' The application path and the file name are joined with nothing between them, so any
        ' separator must already be part of one of them.
        strFile = ModMT2142_Main.gstrAPL_PATH & ModMT2142_Main.gFrmプリント範囲.mstr画面定義_File

        '画面定義を読み、プリンターだけ差し替えて書き戻す
        objReader = New System.IO.StreamReader(strFile, Shift_JIS)
        udtXml = CType(serializer.Deserialize(objReader), mFrmMT2142.XmlData)
        objReader.Close()

        ' Blanks around the typed name are dropped; an empty box stores an empty name.
        udtXml.Xmlプリンター = cmbPrinter.Text.Trim()

        ' False overwrites the whole file in the same Shift_JIS encoding it was read with; every
        ' other field of XmlData keeps the value just read.
        objWriter = New System.IO.StreamWriter(strFile, False, Shift_JIS)
        serializer.Serialize(objWriter, udtXml)
        objWriter.Close()

        ModMT2142_Main.gstrPrinterNm = udtXml.Xmlプリンター
        ModMT2142_Main.gFrmプリント範囲.CntHP.mcntHP_NAME(11) = udtXml.Xmlプリンター
        ModMT2142_Main.gFrmプリント範囲.CntHP.mcntHP_Disp()

        ' OK is reported only after the file and the globals are updated; if reading or writing
        ' throws, nothing below runs.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
