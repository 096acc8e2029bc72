''' <summary>
''' Function-key panel of the print-range dialog: the message line, the progress bar, a row of
''' buttons for keys 1–12 and, above it, buttons for the shift keys 13–24 that have a caption.
''' </summary>
Public Class cntFP
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Arrays run 0 to 24 so a key number indexes them directly; element 0 is never shown on a
    ''' button.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    ''' <summary>
    ''' A button is enabled only when this caption is non-empty and mcntFPintF_FUNC is True, and a
    ''' shift key (13–24) is hidden while its caption is empty.
    ''' </summary>
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>0 maximum, 1 value.</summary>
    Public mcntFPintPbar(1) As Integer

    ''' <summary>Raised with the key number (1–24) when one of the key buttons is clicked.</summary>
    Public Event cntFP_KeyClick(ByVal intKey As Integer)

    Private mlblMsg As New Label
    Private mpbrBar As New ProgressBar
    Private mbtnKey(24) As Button

    Public Sub New()
        Dim intI As Integer
        Dim intX As Integer

        ' Room for the message row at y 2, the shift row at y 30 and the main row at y 60.
        Me.Height = 120
        mlblMsg.Name = "lblMsg"
        mlblMsg.BorderStyle = BorderStyle.Fixed3D
        mlblMsg.TextAlign = ContentAlignment.MiddleLeft
        mlblMsg.SetBounds(4, 2, 780, 24)
        mpbrBar.Name = "pbrBar"
        mpbrBar.SetBounds(790, 2, 226, 24)
        Me.Controls.Add(mlblMsg)
        Me.Controls.Add(mpbrBar)

        For intI = 1 To 24
            mbtnKey(intI) = New Button
            mbtnKey(intI).Name = "btnF" & intI
            mbtnKey(intI).Tag = intI
            mbtnKey(intI).TabStop = False
            ' Keys 1 and 13 share a column, and every group of four columns gets an extra 10 px
            ' gap: key 5 sits at 4 + 4×82 + 1×10 = 342.
            intX = 4 + ((intI - 1) Mod 12) * 82 + (((intI - 1) Mod 12) \ 4) * 10
            If intI <= 12 Then
                mbtnKey(intI).SetBounds(intX, 60, 80, 56)
            Else
                mbtnKey(intI).SetBounds(intX, 30, 80, 28)
            End If
            ' All buttons share one handler; Tag carries the key number raised by cntFP_KeyClick.
            AddHandler mbtnKey(intI).Click, AddressOf subKey_Click
            Me.Controls.Add(mbtnKey(intI))
        Next

        Call mcntFP_Init()
        ' After Init every caption is empty, so all buttons start disabled and the shift buttons
        ' hidden.
        Call cntsubFP_Disp(1)
    End Sub

    Public Sub mcntFP_Init()
        Dim intI As Integer
        For intI = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
        Next
        mcntFPstrMsg = ""
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
    End Sub

    ''' <summary>1 the key buttons, 5 the message line, 6 the progress bar.</summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Dim intI As Integer

        Select Case intMode
            Case 1
                For intI = 1 To 24
                    With mbtnKey(intI)
                        If intI <= 12 Then
                            .Text = Trim(mcntFPstrL_NAME(intI)) & vbCrLf & mcntFPstrB_NAME(intI)
                        Else
                            .Text = "S+" & Trim(mcntFPstrL_NAME(intI)) & " " & mcntFPstrB_NAME(intI)
                            .Visible = (Len(mcntFPstrB_NAME(intI)) > 0)
                        End If
                        .BackColor = mcntFPcolBColor(intI)
                        .ForeColor = mcntFPcolFColor(intI)
                        .Enabled = mcntFPintF_FUNC(intI) And Len(mcntFPstrB_NAME(intI)) > 0
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh repaints at once, so the message appears during long work without
                ' waiting for the message loop.
                mlblMsg.Refresh()
            Case 6
                ' Maximum is clamped to 0 or more before Value, and Value to 0..Maximum: maximum
                ' 50 with value 80 shows 50, value −3 shows 0.
                mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
                mpbrBar.Refresh()
        End Select
    End Sub

    Private Sub subKey_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent cntFP_KeyClick(CInt(CType(sender, Button).Tag))
    End Sub

End Class
