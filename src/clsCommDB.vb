Namespace clsCommDB

    ''' <summary>
    ''' Common services of the program: the settings file, the database connection, the server
    ''' date, the message table and the CSV/PDF file choice and writing.
    ''' </summary>
    Public Class mclsCommDB

        ''' <summary>
        ''' Settings file contents. XmlSerializer writes the field names as element names, so the
        ''' names stay as the callers read them.
        ''' </summary>
        Public Structure 初期設定Data
            Dim Xml会社 As String
            Dim Xml店舗 As String
            Dim Xml名称 As String
            Dim Xml端末 As String
            Dim Xml端末名称 As String
            Dim Xml担当者 As String
            Dim Xml複数起動 As String
            Dim Xmlオラクル As String
            Dim XmlCSV_READ_PATH As String
            Dim XmlCSV_READ_PATHLast As String
            Dim XmlCSV_READ_Last As String
            Dim XmlCSV_WRITE_PATH As String
            Dim XmlCSV_WRITE_PATHLast As String
            Dim XmlCSV_WRITE_Last As String
            Dim XmlEXCEL_PATH As String
            Dim XmlPDF_PATH As String
            Dim XmlLOG_PATH As String
            Dim XmlLOG As String
            Dim Xml端末Level As String
            Dim Xml担当Level As String
            Dim XmlメンテMode As String
            Dim Xml実行チェック As String
            Dim XmlSuperPassWord As String
            Dim XmlPrintNo As String
            Dim Xml検索 As String
            Dim Xml処理店舗 As String
            Dim Xmlプリンター As String
            Dim Xml週開始曜日 As String
            Dim XmlTotalPage As String
        End Structure

        ''' <summary>
        ''' Directory that the settings path is built on; it must be set before pfc共通開始 or psb共通終了,
        ''' and because mstrIni_File starts with a backslash it should not end with one.
        ''' </summary>
        Public mstrPATH As String
        ''' <summary>
        ''' pfcDBOpen replaces this unopened instance, so pfcGetSysdate, FncGET_MSG and the masters
        ''' given this connection need a successful pfcDBOpen first.
        ''' </summary>
        Public mcnnMate As New NpgsqlConnection
        Public Xml初期設定 As 初期設定Data

        ''' <summary>
        ''' Server date as a yyyymmdd integer, filled by pfcGetSysdate.
        ''' </summary>
        Public mintSYSDATE As Integer
        ''' <summary>
        ''' Server time as an HHmmss integer, so a leading zero is lost: 09:30:05 is held as 93005.
        ''' </summary>
        Public mintSYSDATE_Time As Integer
        ''' <summary>
        ''' Text of the lowest-numbered message found by FncGET_MSG; it keeps its old value when
        ''' none is found.
        ''' </summary>
        Public mstrMsg_1 As String
        ''' <summary>Print sequence shown in the report header; mFrmRptPrint counts it.</summary>
        Public mintPrintSEQ_999 As Integer

        'ファイル選択（CSV・PDF共用）
        Public mstrCSV_Write_Title As String
        ''' <summary>
        ''' Folder the save dialog opens in; after a successful choice it is set to the chosen
        ''' file's folder, so the next dialog opens there.
        ''' </summary>
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        ''' <summary>
        ''' Compared without regard to case against Path.GetExtension, which includes the dot, so it
        ''' must be given with the dot, as ".csv".
        ''' </summary>
        Public mstrCSV_Write_Filter_Chk As String
        ''' <summary>
        ''' Set only when the status becomes 0; on cancel or error it keeps the previous choice, and
        ''' pfcCSV_Write_Item writes to it.
        ''' </summary>
        Public mstrCSV_Write_File_Name As String
        ''' <summary>0 OK, 1 cancelled, 2 wrong extension, 9 any other error.</summary>
        Public mintCSV_Write_Status As Integer

        ''' <summary>
        ''' Relative to mstrPATH.
        ''' </summary>
        Private mstrIni_File As String = "\INI\MT2142_初期設定.xml"
        ''' <summary>
        ''' Used both for the settings file and for CSV output.
        ''' </summary>
        Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        ''' <summary>
        ''' Built once per instance and reused for both reading and writing the settings.
        ''' </summary>
        Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(初期設定Data))

        ' 機能: 初期設定ファイル読込
        Public Function pfc共通開始(ByVal obj As Object) As Boolean
            Try
                Using objReader As New System.IO.StreamReader(mstrPATH & mstrIni_File, Shift_JIS)
                    ' Any failure, such as a missing file or malformed XML, is caught below and
                    ' leaves Xml初期設定 unchanged.
                    Xml初期設定 = CType(serializer.Deserialize(objReader), 初期設定Data)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ' 機能: 初期設定ファイル書込
        Public Sub psb共通終了()
            ' No Try here, so a write failure reaches the caller; False overwrites the whole file
            ' with the current Xml初期設定.
            Using objWriter As New System.IO.StreamWriter(mstrPATH & mstrIni_File, False, Shift_JIS)
                serializer.Serialize(objWriter, Xml初期設定)
            End Using
        End Sub

        ' 機能: データベース接続
        Public Function pfcDBOpen() As Boolean
            Try
                ' pfcDBOpen passes this settings value as the connection string; if Open fails,
                ' mcnnMate still holds the new, unopened connection.
                mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ' 機能: サーバー日付・時刻取得
        Public Sub pfcGetSysdate()
            ' A SELECT without FROM always yields one row, so drw is not checked for Nothing; the
            ' to_char casts turn the server clock into yyyymmdd and HHmmss integers.
            Dim drw As DataRow = pfcSelect(mcnnMate, "SELECT to_char(now(), 'YYYYMMDD')::int, to_char(now(), 'HH24MISS')::int")
            mintSYSDATE = drw(0)
            mintSYSDATE_Time = drw(1)
        End Sub

        ' 機能: メッセージ取得（最初の１件）
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            ' BETWEEN is inclusive and ORDER BY no makes the first row the lowest number: with
            ' messages 120 and 150, FncGET_MSG(100, 199) takes 120's text.
            Dim drw As DataRow = pfcSelect(mcnnMate, "SELECT text FROM msg WHERE no BETWEEN @p0 AND @p1 ORDER BY no", intFrom, intTo)
            If drw Is Nothing Then Return False
            mstrMsg_1 = drw(0)
            Return True
        End Function

        ''' <summary>
        ''' First row of a parameterised SELECT (values bound as @p0, @p1, …), or Nothing. Shared
        ''' so that the masters run it on their own connection.
        ''' </summary>
        Public Shared Function pfcSelect(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objValues() As Object) As DataRow
            Dim dtb As New DataTable
            Using cmd As New NpgsqlCommand(strSQL, cnn)
                For intI As Integer = 0 To objValues.Length - 1
                    ' Parameter names p0, p1, … follow the argument order and match the @p0, @p1
                    ' placeholders; with no extra arguments the array is empty and nothing is
                    ' bound.
                    cmd.Parameters.AddWithValue("p" & intI, objValues(intI))
                Next
                Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                    ' The whole result is loaded before only the first row is returned, so the
                    ' query should select the row it wants first.
                    dtb.Load(rdr)
                End Using
            End Using
            If dtb.Rows.Count = 0 Then Return Nothing
            Return dtb.Rows(0)
        End Function

        ' 機能: 書出ファイル選択
        Public Sub pfcCSV_Write_Main()
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    ' Cancel sets status 1 and leaves the file name and folder untouched.
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Exit Sub
                    End If
                    ' A name with no extension gives an empty string and so status 2; UCase makes
                    ' ".CSV" match ".csv".
                    If UCase(System.IO.Path.GetExtension(dlg.FileName)) <> UCase(mstrCSV_Write_Filter_Chk) Then
                        mintCSV_Write_Status = 2
                        Exit Sub
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                    mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(dlg.FileName)
                    mintCSV_Write_Status = 0
                End Using
            Catch ex As Exception
                ' Any exception, including one from showing the dialog, sets status 9.
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ' 機能: ＣＳＶ１行書込（blnAppend = False で新規作成）
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                ' Each call opens and closes the file: the first line should be written with
                ' blnAppend False to create or truncate it, later lines with True; WriteLine adds
                ' the platform line break.
                Using objWriter As New System.IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    objWriter.WriteLine(strData)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
