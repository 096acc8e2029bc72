''' <summary>
''' The tests' one shared helper: the settings file, the database rows, and a run of the program
''' from its own start (Application.Run of mFrmMT2142, as Main does) with a thread that plays the
''' user's steps and answers message boxes and file dialogs.
''' </summary>
Module TestKit

    Public ReadOnly gstrIni As String = Application.StartupPath & "/INI/MT2142_初期設定.xml"
    Public ReadOnly gstrDef As String = Application.StartupPath & "/INI/MT2142_商品売上詳細.xml"
    Public ReadOnly gstrOut As String = IO.Path.Combine(IO.Path.GetTempPath(), "mt2142_test")

    ''' <summary>Texts of the message boxes the run showed, in order.</summary>
    Public gMessages As New List(Of String)
    ''' <summary>Answer for the next file dialog: a file name, or Nothing to cancel.</summary>
    Public gstrFileAnswer As String
    ''' <summary>Answer for the next input box.</summary>
    Public gstrInputAnswer As String
    Private mexError As Exception
    ''' <summary>True while a posted key press runs; only window steps go on meanwhile.</summary>
    Private mblnBusy As Boolean
    Private mlstWindowSteps As New List(Of Func(Of Boolean))
    Private mstrShippedIni As String
    ''' <summary>The forms visible at the user thread's last two looks.</summary>
    Private mfrmShown() As Form

    ''' <summary>
    ''' Fresh start: settings as shipped with the given changes, no screen definition file,
    ''' master rows for company 1 and no sales.
    ''' </summary>
    Public Sub Reset(Optional ByVal intTenpo As Integer = 99999, Optional ByVal intTotalPage As Integer = 0)
        If mstrShippedIni Is Nothing Then mstrShippedIni = IO.File.ReadAllText(gstrIni, Text.Encoding.GetEncoding("Shift_JIS"))
        Dim strIni As String = mstrShippedIni.Replace("<Xml処理店舗>99999<", "<Xml処理店舗>" & intTenpo & "<")
        strIni = strIni.Replace("<XmlTotalPage>0<", "<XmlTotalPage>" & intTotalPage & "<")
        strIni = strIni.Replace(">/tmp<", ">" & gstrOut & "<")
        IO.File.WriteAllText(gstrIni, strIni, Text.Encoding.GetEncoding("Shift_JIS"))
        IO.File.Delete(gstrDef)
        If IO.Directory.Exists(gstrOut) Then IO.Directory.Delete(gstrOut, True)
        IO.Directory.CreateDirectory(gstrOut)
        Environment.SetEnvironmentVariable("MT2142_SPOOL", gstrOut)

        Sql("TRUNCATE systm, sname, tenpo, bunri, bumon, maker, class, syohn, eigyo, urtzm")
        Sql("INSERT INTO systm VALUES (1, 4, 20)")
        Sql("INSERT INTO tenpo VALUES (1, 1, '本店'), (1, 2, '駅前店')")
        Sql("INSERT INTO bumon VALUES (1, 10, '食品'), (1, 20, '雑貨')")
        Sql("INSERT INTO bunri VALUES (1, 5, '菓子')")
        Sql("INSERT INTO maker VALUES (1, 7, 'アサヒ')")
        Sql("INSERT INTO class VALUES (1, 3, '定番')")
        Sql("INSERT INTO syohn (kaisya, tenpo, cd, name, maker, hinban, colono, sizeno) VALUES (1, 0, 4901, 'せんべい', 7, 'HB-1', 2, 3), (1, 0, 4902, 'タオル', 7, 'HB-2', 0, 0)")
        Sql("INSERT INTO sname VALUES (1, 1, 2, '赤', 0), (1, 2, 3, 'Ｍ', 0)")
        gMessages.Clear()
    End Sub

    Public Sub Sql(ByVal strSQL As String)
        Using cnn As New Npgsql.NpgsqlConnection("Host=localhost;Database=mt2142;Username=mt2142;Password=mt2142")
            cnn.Open()
            Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>One sales row of table urtzm: store, day, 部門, product, then kosu, urkei, dkei and the sale twins.</summary>
    Public Sub Sale(ByVal intTenpo As Integer, ByVal intYmd As Integer, ByVal intBumon As Integer, ByVal lngSyohn As Long, ByVal ParamArray decFig() As Decimal)
        Sql(String.Format("INSERT INTO urtzm (tenpo, ymd, bunri, bumon, maker, class, syohn, kosu, urkei, dkei, kosu_s, urkei_s, dkei_s) VALUES ({0}, {1}, 5, {2}, 7, 3, {3}, {4})",
                          intTenpo, intYmd, intBumon, lngSyohn, String.Join(", ", decFig)))
    End Sub

    ''' <summary>The print-range dialog while it is shown.</summary>
    Public Function Dlg() As Frmプリント範囲
        Return ModMT2142_Main.gFrmプリント範囲
    End Function

    ''' <summary>
    ''' A step that gives the dialog the keyboard and presses a function key (with Shift for 13–24)
    ''' on it. The press is posted, so that the windows it opens run in the program's own loop
    ''' while later steps go on.
    ''' </summary>
    Public Function Key(ByVal intKey As Integer) As Func(Of Boolean)
        Return Function()
                   Dim k As Keys = Keys.F1 + ((intKey - 1) Mod 12)
                   If intKey > 12 Then k = k Or Keys.Shift
                   GiveFocus(Dlg)
                   mblnBusy = True
                   Dlg.BeginInvoke(Guard(Sub() Dlg.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Dlg, {New KeyEventArgs(k)})))
                   Return True
               End Function
    End Function

    ''' <summary>A step that runs an action on the UI thread.</summary>
    Public Function Act(ByVal subAct As Action) As Func(Of Boolean)
        Return Function()
                   Dlg.Invoke(subAct)
                   Return True
               End Function
    End Function

    ''' <summary>A step that waits for a shown window of the type, hands it to the action and closes it.</summary>
    Public Function Window(ByVal strType As String, ByVal subAct As Action(Of Form)) As Func(Of Boolean)
        Window = Function()
                   Dim frmFind As Form = mfrmShown.FirstOrDefault(Function(f) f.GetType().Name = strType)
                   If frmFind Is Nothing OrElse Not GiveFocus(frmFind) Then Return False
                   frmFind.Invoke(Sub()
                                      subAct(frmFind)
                                      If Not frmFind.IsDisposed Then frmFind.Close()
                                  End Sub)
                   Return True
               End Function
        mlstWindowSteps.Add(Window)
    End Function

    Private Function Guard(ByVal subAct As Action) As MethodInvoker
        Return Sub()
                   Try
                       subAct()
                   Catch ex As Exception
                       mexError = ex
                   End Try
                   mblnBusy = False
               End Sub
    End Function

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal ptrName As IntPtr) As IntPtr
    Private Declare Function XSetInputFocus Lib "libX11.so.6" (ByVal ptrDisplay As IntPtr, ByVal ptrWindow As IntPtr, ByVal intRevertTo As Integer, ByVal ptrTime As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal ptrDisplay As IntPtr) As Integer
    Private mptrDisplay As IntPtr

    ''' <summary>
    ''' Gives the window the keyboard, as the user's click does (there is no window manager), and
    ''' waits until the program has taken it. Mono ignores the close of a form while another modal
    ''' form is the active one, so this is the state in which the user meets the program. The window
    ''' may not be mapped yet on a loaded machine, so the user clicks again until it is.
    ''' </summary>
    Private Function GiveFocus(ByVal frm As Form) As Boolean
        If mptrDisplay = IntPtr.Zero Then mptrDisplay = XOpenDisplay(IntPtr.Zero)
        For intI As Integer = 1 To 40
            XSetInputFocus(mptrDisplay, frm.Handle, 2, IntPtr.Zero)
            XFlush(mptrDisplay)
            Threading.Thread.Sleep(50)
            If Form.ActiveForm Is frm Then Return True
        Next
        Return False
    End Function

    ''' <summary>The visible forms, read from the test's thread while the program may change the list.</summary>
    Private Function VisibleForms() As Form()
        Do
            Try
                Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToArray()
            Catch ex As InvalidOperationException
                ' 一覧が変わっている途中
            End Try
        Loop
    End Function

    ''' <summary>
    ''' Runs the program with the command line value as its first value. A thread of the test acts
    ''' as the user: every 50 ms it looks at the windows, and it posts to the program only when it
    ''' acts, so the program's own message loops get no other messages (a timer on the program's
    ''' thread would wake them at every tick). It acts only on windows already visible at its
    ''' previous look, as a user would. Message boxes, input boxes and file dialogs are answered
    ''' first; a step runs while the dialog is shown and no key is being handled (a window step also
    ''' meanwhile), and one that returns False is tried again. 30 s with nothing done ends the whole
    ''' test run as failed, since the program's thread is then stuck.
    ''' F1 ends the run unless the program already ended.
    ''' </summary>
    Public Sub Run(ByVal strCommand As String, ByVal ParamArray steps() As Func(Of Boolean))
        ' モジュールを起動時の状態に戻す（FormClosed が参照を外すため）
        GetType(ModMT2142_Main).TypeInitializer.Invoke(Nothing, Nothing)
        Dim queSteps As New Queue(Of Func(Of Boolean))(steps)
        Dim frm As New mFrmMT2142
        Dim lstAnswered As New List(Of Form)
        Dim blnEnd As Boolean = False
        Dim datLast As Date = Now
        Dim frmPrevious() As Form = {}
        Dim strTest As String = New Diagnostics.StackFrame(1).GetMethod().Name
        queSteps.Enqueue(Key(1))
        mexError = Nothing
        mblnBusy = False
        mfrmShown = {}

        ' コマンドライン（テストランナーの引数の代わり）
        AddHandler frm.Load, Sub() ModMT2142_Main.gudtCommandData(1).mstrCommand = strCommand

        Dim thdUser As New Threading.Thread(
            Sub()
                Do Until blnEnd
                    Threading.Thread.Sleep(50)
                    Try
                        Dim frmVisible() As Form = VisibleForms()
                        mfrmShown = frmVisible.Intersect(frmPrevious).ToArray()
                        frmPrevious = frmVisible
                        Dim frmAnswer As Form = mfrmShown.Except(lstAnswered).FirstOrDefault(Function(f) {"MessageBoxForm", "DialogForm", "Form"}.Contains(f.GetType().Name))
                        If frmAnswer IsNot Nothing AndAlso GiveFocus(frmAnswer) Then
                            lstAnswered.Add(frmAnswer)
                            datLast = Now
                            Select Case frmAnswer.GetType().Name
                                Case "MessageBoxForm"
                                    gMessages.Add(frmAnswer.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frmAnswer))
                                    frmAnswer.BeginInvoke(New MethodInvoker(AddressOf frmAnswer.Close))
                                Case "DialogForm"
                                    Dim fd As Object = frmAnswer.GetType().GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frmAnswer)
                                    Dim strFile As String = gstrFileAnswer
                                    frmAnswer.BeginInvoke(New MethodInvoker(
                                        Sub()
                                            If strFile IsNot Nothing Then CType(FileField(fd, "fileNameComboBox"), ComboBox).Text = strFile
                                            CType(FileField(fd, IIf(strFile Is Nothing, "cancelButton", "openSaveButton")), Button).PerformClick()
                                        End Sub))
                                Case Else
                                    ' InputBox
                                    Dim strInput As String = gstrInputAnswer
                                    frmAnswer.BeginInvoke(New MethodInvoker(
                                        Sub()
                                            frmAnswer.Controls.OfType(Of TextBox).First().Text = strInput
                                            CType(frmAnswer.AcceptButton, Button).PerformClick()
                                        End Sub))
                            End Select
                            Continue Do
                        End If
                        If Now > datLast.AddSeconds(30) Then
                            ' 画面のスレッドが戻らないので、テストの実行ごと失敗にする
                            Console.Error.WriteLine("[FAIL] " & strTest & ": the program did not come back within 30 s; shown: " & String.Join(", ", mfrmShown.Select(Function(f) f.GetType().Name)))
                            Environment.Exit(1)
                        End If
                        If mexError IsNot Nothing AndAlso queSteps.Count > 1 Then
                            queSteps = New Queue(Of Func(Of Boolean))({Key(1)})
                        End If
                        If queSteps.Count = 0 OrElse Not mfrmShown.Contains(Dlg()) Then Continue Do
                        If mblnBusy AndAlso Not mlstWindowSteps.Contains(queSteps.Peek()) Then Continue Do
                        Dim stp As Func(Of Boolean) = queSteps.Dequeue()
                        If stp() = False Then
                            queSteps = New Queue(Of Func(Of Boolean))({stp}.Concat(queSteps))
                        Else
                            datLast = Now
                        End If
                    Catch ex As Exception
                        mexError = ex
                    End Try
                Loop
            End Sub)
        ' 画面の処理で起きた例外もテストの失敗にする
        Dim hdlError As Threading.ThreadExceptionEventHandler = Sub(o, ev) mexError = ev.Exception
        AddHandler Application.ThreadException, hdlError
        thdUser.Start()
        Application.Run(frm)
        blnEnd = True
        thdUser.Join()
        RemoveHandler Application.ThreadException, hdlError
        If mexError IsNot Nothing Then Throw New Exception("step failed", mexError)
    End Sub

    Private Function FileField(ByVal fd As Object, ByVal strName As String) As Object
        Return GetType(FileDialog).GetField(strName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(fd)
    End Function

    ''' <summary>The status line of the dialog's key panel.</summary>
    Public Function StatusLine() As String
        Return Dlg.CntFP.mcntFPstrMsg
    End Function

    ''' <summary>Rows of gdtbMain for one store as "SUB/SYOHN" in table order.</summary>
    Public Function RowKeys(ByVal intTenpo As Integer) As String
        Return String.Join(" ", ModMT2142_Main.gdtbMain.Rows.Cast(Of DataRow).Where(Function(r) r("TENPO") = intTenpo).Select(Function(r) r("SUB") & "/" & r("SYOHN")))
    End Function

    Public Function IniText() As String
        Return IO.File.ReadAllText(gstrIni, Text.Encoding.GetEncoding("Shift_JIS"))
    End Function

End Module
