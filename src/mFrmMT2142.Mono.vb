Partial Class mFrmMT2142

    ''' <summary>
    ''' Mono drops the close message of a disabled form, and a main form closed inside a modal
    ''' dialog's message loop ends only that loop, so Application.Run would never return. The
    ''' hidden, disabled start form therefore takes its close message enabled, but only once no
    ''' dialog is modal: the close after ShowDialog (or in Load) ends the program.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = &H10 AndAlso (ModMT2142_Main.gFrmプリント範囲 Is Nothing OrElse Not ModMT2142_Main.gFrmプリント範囲.Modal) Then
            Me.Enabled = True
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Mono raises Shown even for a form that Load has closed (message 90); .NET does not.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        If Me.IsDisposed = False Then
            MyBase.OnShown(e)
        End If
    End Sub

End Class
