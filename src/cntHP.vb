''' <summary>
''' Header panel of the print-range dialog. Slots: 0 title, 1 name, 2 version, 3 and 4 store,
''' 5 and 6 terminal, 7 and 8 担当者, 9 and 10 spare, 11 printer.
''' </summary>
Public Class cntHP
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Assigning these texts changes nothing on screen until mcntHP_Disp copies them to the labels.
    ''' </summary>
    Public mcntHP_NAME(11) As String

    Private mlblHP(11) As Label

    Public Sub New()
        Dim intI As Integer

        Me.Height = 100
        Me.BackColor = Color.AliceBlue
        For intI = 0 To 11
            mlblHP(intI) = New Label
            mlblHP(intI).Name = "lblHP" & intI
            mlblHP(intI).AutoSize = False
            Me.Controls.Add(mlblHP(intI))
        Next

        'タイトル
        mlblHP(0).SetBounds(212, 8, 600, 40)
        mlblHP(0).Font = New Font(Me.Font.FontFamily, 18, FontStyle.Bold)
        mlblHP(0).TextAlign = ContentAlignment.MiddleCenter
        mlblHP(1).SetBounds(8, 8, 200, 24)
        mlblHP(2).SetBounds(816, 8, 200, 24)
        mlblHP(2).TextAlign = ContentAlignment.TopRight
        '店舗・端末・担当者・予備（見出しと値の組）
        For intI = 3 To 10
            ' Slots 3 to 10 form one row of 100 px cells: slot 3 at x 8, slot 10 at x 708.
            mlblHP(intI).SetBounds(8 + (intI - 3) * 100, 64, 100, 24)
        Next
        mlblHP(11).SetBounds(816, 64, 200, 24)
        mlblHP(11).TextAlign = ContentAlignment.TopRight

        Call mcntHP_Init()
    End Sub

    Public Sub mcntHP_Init()
        Dim intI As Integer
        For intI = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    Public Sub mcntHP_Disp()
        Dim intI As Integer
        For intI = 0 To 11
            ' Copies all 12 slots, so an empty slot clears its label.
            mlblHP(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub

End Class
