Public Class mFrmMT2142

    ''' <summary>
    ''' True only when Load opened the connection itself through pfcDBOpen; FormClosed closes the
    ''' connection only in that case, so a connection that was already open in ModMT2142_Main is
    ''' left open for whoever opened it.
    ''' </summary>
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative name joined directly onto the startup folder by subXml_画面定義_Read; the leading
    ''' backslash supplies the separator, giving &lt;startup folder&gt;\INI\MT2142_商品売上詳細.xml. Shown
    ''' also passes this relative name on to the range dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT2142_商品売上詳細.xml"
    ''' <summary>
    ''' Full path built from gstrAPL_PATH and mstr画面定義_File; it is used both to read an existing
    ''' definition and to write the default one when the file is absent.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The definition file is read and written with this encoding, so a hand-edited file must be
    ''' saved as Shift_JIS for its Japanese captions to load intact.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the definition after deserializing, or the defaults set by subXML_NoFile;
    ''' subXml_to_項目Data parses every line from here, and Shown reads its printer name.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' Built once for XmlData and reused for both Deserialize and Serialize, so the element names
    ''' in the file are the field names of XmlData.
    ''' </summary>
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Output row count. After subプリント実行処理 it holds the number of rows in the final sorted
    ''' gdtbMain, and each output key in gFrmプリント範囲_Out goes on to print, write a PDF or export a
    ''' CSV only when it is above zero.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Raw command-line text captured in Load; subXml_to_項目Data splits it on commas and
    ''' subＣｏｍｍａｎｄ項目定義変換処理 stores up to five fields.
    ''' </summary>
    Private mstrCommand As String
    ''' <summary>
    ''' DataView sort expression built by subｿｰﾄ順設定 from the ranking radio and applied in
    ''' subプリント実行処理 when the sorted copy of gdtbMain is made.
    ''' </summary>
    Private mstrSort As String

    ''' <summary>
    ''' Current gdtbMain row during CSV export; it is a field rather than a local because
    ''' sub日次CSVﾃﾞｰﾀ設定 reads it without taking a parameter.
    ''' </summary>
    Private mRow As DataRow
    ''' <summary>
    ''' CSV line under construction. fncCSV_Write_Item empties it for each row and appends the key
    ''' columns, then sub日次CSVﾃﾞｰﾀ設定 appends the numeric columns before the line is written.
    ''' </summary>
    Private mstrData As String

#Region "メインの処理"

    ' 説明: あらかじめフォームをすべて読むがメインフォームとなる。
    '
    <STAThread()> _
    Public Shared Sub Main()
        ' Application.Run returns when this form closes, which Shown does right after the range
        ' dialog's ShowDialog returns, so the program lives exactly as long as that dialog.
        Application.Run(New mFrmMT2142)
    End Sub

    Private Sub mFrmMT2142_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' The operator number, operator level and last CSV folder are written back into the shared
        ' initial-settings object before psb共通終了 runs, so the values changed during the session
        ' are already in place for it; for example operator 123 is stored as "00123".
        ModMT2142_Main.gobjCommDB.Xml初期設定.Xml担当者 = Format(ModMT2142_Main.glngIni担当者, "00000")
        ModMT2142_Main.gobjCommDB.Xml初期設定.Xml担当Level = Format(ModMT2142_Main.gintIni担当Level, "0")
        ModMT2142_Main.gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = ModMT2142_Main.gstrIniCSV_WRITE_PATHLast

        Call ModMT2142_Main.gobjCommDB.psb共通終了()
        ' Only a connection this form opened is closed here; one that Load found already open is
        ' left to its owner.
        If Me.mblnDBOpen = True Then
            Call ModMT2142_Main.gobjCommDB.mcnnMate.Close()
        End If

        ' Drops the module-level references to the helpers and subforms once the host form is
        ' gone.
        ModMT2142_Main.gobjCommDB = Nothing
        ModMT2142_Main.gobjTenpo = Nothing
        ModMT2142_Main.gobjDbnri = Nothing
        ModMT2142_Main.gobjBunri = Nothing
        ModMT2142_Main.gobjBumon = Nothing
        ModMT2142_Main.gobjTanto = Nothing
        ModMT2142_Main.gobjSiire = Nothing
        ModMT2142_Main.gobjMaker = Nothing
        ModMT2142_Main.gobjRegmf = Nothing
        ModMT2142_Main.gobjSystm = Nothing
        ModMT2142_Main.gobjClass = Nothing
        ModMT2142_Main.gobjEigyo = Nothing
        ModMT2142_Main.gFrmMs_Get = Nothing
        ModMT2142_Main.gFrm集計明細 = Nothing
        ModMT2142_Main.gFrmプリント範囲 = Nothing

    End Sub

    ' 機能: “アプリケーション開始処理”。
    ' 引数: 
    ' 戻値: 
    Private Sub mFrmMT2142_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Version text such as "Ver " followed by ProductVersion; Shown puts it in header slot 2.
        ModMT2142_Main.gstrVER = "Ver " & Me.ProductVersion
        ModMT2142_Main.gstrAPL_PATH = Application.StartupPath
        ' gobjCommDB needs the application folder before pfc共通開始 is called on the next line.
        ModMT2142_Main.gobjCommDB.mstrPATH = ModMT2142_Main.gstrAPL_PATH

        ' pfc共通開始 must succeed before anything else uses gobjCommDB; End stops the process at
        ' once, so no FormClosed clean-up runs on this path.
        If ModMT2142_Main.gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
            Exit Sub
        End If

        ' Connection ownership: a closed module connection means this program opens its own and
        ' records that in mblnDBOpen, while an already-open one is pushed into gobjCommDB; either
        ' way gobjCommDB.mcnnMate and ModMT2142_Main.mcnnMate end up as the same connection.
        If ModMT2142_Main.mcnnMate.State = ConnectionState.Closed Then
            If ModMT2142_Main.gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
                Exit Sub
            End If
            ModMT2142_Main.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
            Me.mblnDBOpen = True
        Else
            ModMT2142_Main.gobjCommDB.mcnnMate = ModMT2142_Main.mcnnMate
            Me.mblnDBOpen = False
        End If

        ' The master helpers listed here and the three subforms all receive that one connection;
        ' this has to come before the other-names lookups below, the system lookup and the
        ' aggregation run by gFrm集計明細.
        ModMT2142_Main.gobjTenpo.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjDbnri.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjBunri.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjBumon.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjTanto.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjSiire.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjMaker.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjSyohn.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjKmf.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjClass.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjEigyo.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjSNAME.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjRegmf.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gobjSystm.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate

        ModMT2142_Main.gFrmMs_Get.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gFrm集計明細.gcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate
        ModMT2142_Main.gFrmプリント範囲.mcnnMate = ModMT2142_Main.gobjCommDB.mcnnMate

        ' The same helpers also receive the shared gobjCommDB, and the range dialog gets it as
        ' gobjCommDB.
        ModMT2142_Main.gobjTenpo.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjDbnri.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjBunri.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjBumon.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjTanto.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjSiire.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjMaker.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjRegmf.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjSystm.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjSyohn.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjKmf.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjClass.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjEigyo.mobjcommDB = ModMT2142_Main.gobjCommDB
        ModMT2142_Main.gobjSNAME.mobjcommDB = ModMT2142_Main.gobjCommDB

        ModMT2142_Main.gFrmプリント範囲.gobjCommDB = ModMT2142_Main.gobjCommDB

        ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, which are kept as the start date
        ' and time of this run.
        ModMT2142_Main.gobjCommDB.pfcGetSysdate()
        ModMT2142_Main.gintSTART_Date = ModMT2142_Main.gobjCommDB.mintSYSDATE
        ModMT2142_Main.gintSTART_Time = ModMT2142_Main.gobjCommDB.mintSYSDATE_Time

        ' Each initial-setting value is copied into a module global, and later code reads only the
        ' globals: gintIniCSV_WRITE_Last chooses the CSV folder, gstrIniPDF_PATH the PDF folder,
        ' and gintIni処理店舗 decides whether the store range comes from the dialog or is fixed to
        ' that store.
        ModMT2142_Main.gintIni会社 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml会社
        ModMT2142_Main.gintIni店舗 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml店舗
        ModMT2142_Main.gstrIni名称 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml名称
        ModMT2142_Main.gintIni端末 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml端末
        ModMT2142_Main.gstrIni端末名称 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml端末名称
        ModMT2142_Main.glngIni担当者 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml担当者
        ModMT2142_Main.gintInt複数起動 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml複数起動
        ModMT2142_Main.gstrIniオラクル = ModMT2142_Main.gobjCommDB.Xml初期設定.Xmlオラクル
        ModMT2142_Main.gstrIniCSV_READ_PATH = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        ModMT2142_Main.gstrIniCSV_READ_PATHLast = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        ModMT2142_Main.gintIniCSV_READ_Last = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        ModMT2142_Main.gstrIniCSV_WRITE_PATH = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        ModMT2142_Main.gstrIniCSV_WRITE_PATHLast = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        ModMT2142_Main.gintIniCSV_WRITE_Last = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        ModMT2142_Main.gstrIniEXCEL_PATH = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        ModMT2142_Main.gstrIniPDF_PATH = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlPDF_PATH
        ModMT2142_Main.gstrIniLOG_PATH = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlLOG_PATH
        ModMT2142_Main.gstrIniLOG = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlLOG
        ModMT2142_Main.gintIni端末Level = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml端末Level
        ModMT2142_Main.gintIni担当Level = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml担当Level
        ModMT2142_Main.gintIniメンテMode = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlメンテMode
        ModMT2142_Main.gblnIni実行chk = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml実行チェック
        ModMT2142_Main.gintIniSuperPassWord = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlSuperPassWord
        ModMT2142_Main.gintIniPrintNo = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlPrintNo
        ModMT2142_Main.gintIni検索 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml検索
        ModMT2142_Main.gintIni処理店舗 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml処理店舗
        ModMT2142_Main.gstrIniプリンター = ModMT2142_Main.gobjCommDB.Xml初期設定.Xmlプリンター
        ModMT2142_Main.gintIni週開始曜日 = ModMT2142_Main.gobjCommDB.Xml初期設定.Xml週開始曜日
        ModMT2142_Main.gintIniTotalPage = ModMT2142_Main.gobjCommDB.Xml初期設定.XmlTotalPage

        ' objSNAME is gobjSNAME itself, so each lookup overwrites record 0. Every result is read
        ' straight after its own get, before the next key is set. The keys use main 999 with sub
        ' keys 40, 49, 50 and 52. A failed lookup keeps the 0 set beforehand.
        Dim objSNAME As clsSNAME.mclsSNAME
        ' The store-lock flag read with sub key 40 is passed on to gobjSyohn at the end of this
        ' block.
        objSNAME = ModMT2142_Main.gobjSNAME

        'その他名称マスタから商品店舗ロック抽出
        ModMT2142_Main.gintSyohnTenpoLock = 0
        objSNAME.mudtSNAME(0).mintKAISYA = ModMT2142_Main.gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 40
        If objSNAME.fncその他名_get = True Then
            ModMT2142_Main.gintSyohnTenpoLock = objSNAME.mudtSNAME(0).mdecVALUE1
        End If

        ModMT2142_Main.gobjSyohn.mintSyohnTenpoLock = ModMT2142_Main.gintSyohnTenpoLock

        'その他名称マスタからカラー・サイズ必須フラグを抽出
        '専門店フラグ = 0
        ModMT2142_Main.gintSENMON = 0
        'カラー選択可否フラグ設定
        ModMT2142_Main.gintColor_Select = 0
        'サイズ選択可否フラグ設定
        ModMT2142_Main.gintSize_Select = 0

        ' The three flags were reset to 0 above. gintSENMON, read with sub key 52, adds the seven
        ' brand, colour and size columns to the CSV; gintColor_Select and gintSize_Select, read
        ' with sub keys 49 and 50, decide in fncCSV_HINCOSI_GET whether the colour and size branch
        ' numbers are written or left blank.
        objSNAME.mudtSNAME(0).mintKAISYA = ModMT2142_Main.gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 49
        If objSNAME.fncその他名_get = True Then
            ModMT2142_Main.gintColor_Select = objSNAME.mudtSNAME(0).mdecVALUE1
        End If

        objSNAME.mudtSNAME(0).mintKAISYA = ModMT2142_Main.gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 50
        If objSNAME.fncその他名_get = True Then
            ModMT2142_Main.gintSize_Select = objSNAME.mudtSNAME(0).mdecVALUE1
        End If

        objSNAME.mudtSNAME(0).mintKAISYA = ModMT2142_Main.gintIni会社
        objSNAME.mudtSNAME(0).mintMAIN = 999
        objSNAME.mudtSNAME(0).mlngSUB = 52
        If objSNAME.fncその他名_get = True Then
            ModMT2142_Main.gintSENMON = objSNAME.mudtSNAME(0).mdecVALUE1
        End If

        'API コマンドライン取得
        mstrCommand = Command()

        ' Besides the screen definition this call also parses mstrCommand, which is why Command()
        ' is captured just before it.
        Call subXml_画面定義_Read()
        ' 画面定義エラーで閉じたときは以降の処理をしない
        If Me.IsDisposed Then Exit Sub

        ' The system record is cleared and keyed by company before the get. gint期首 and gint締日
        ' below feed gobj日付管理 each time subプリント実行処理 works out a period.
        Call ModMT2142_Main.gobjSystm.subシステム_Clear_All()

        ModMT2142_Main.gobjSystm.mudtSYSTM(0).mintKAISYA = ModMT2142_Main.gintIni会社
        ModMT2142_Main.gobjSystm.fncシステム_get()

        'システム情報
        ModMT2142_Main.gint期首 = ModMT2142_Main.gobjSystm.mudtSYSTM(0).mintHAJIME
        ModMT2142_Main.gint締日 = ModMT2142_Main.gobjSystm.mudtSYSTM(0).mintSIME

        '集計データテーブル定義
        Call subMainDataTable_Set()

        '型名マスタ・サブアイテム抽出用テーブル
        Call subSyohn_SubDataTable_set()

    End Sub

    ''' <summary>
    ''' Raised by the range dialog through the handler added in Shown. When the processing store is
    ''' 99999 nothing changes; for a fixed store the store item's ToTxtFlag (1 in the default
    ''' definition) is cleared and the 年月From text is selected so typing replaces it.
    ''' </summary>
    Private Sub gFrmプリント範囲_ShownGo()
        If ModMT2142_Main.gintIni処理店舗 = 99999 Then
        Else
            ModMT2142_Main.gFrmプリント範囲.gudt項目Data(1).mintToTxtFlag = 0
            ModMT2142_Main.gFrmプリント範囲.txt年月From.SelectAll()
        End If

    End Sub


    ''' <summary>
    ''' Copies the parsed definition into the range dialog, fills its header and function keys, sets
    ''' the default ticks, applies the command-line period and then shows the dialog modally; all
    ''' report work happens inside that dialog through gFrmプリント範囲_Out.
    ''' </summary>
    Private Sub FrmMT2142_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim intI As Integer


        With ModMT2142_Main.gFrmプリント範囲
            ' Attaching the handlers here routes the dialog's function keys and its shown event
            ' back to this form; Shown fires only once per form, so each handler is added once.
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo

            .mstr画面定義_File = Me.mstr画面定義_File

            '画面定義
            ReDim .gudtCommandData(ModMT2142_Main.gudtCommandData.Length)
            ' After this assignment the dialog's field and ModMT2142_Main.gudtCommandData refer to
            ' one array, so a change made through either is seen by both; the same holds for the
            ' checkbox, radio and item arrays assigned below.
            .gudtCommandData = ModMT2142_Main.gudtCommandData

            ReDim .gudtチェックボックス項目Data(ModMT2142_Main.gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = ModMT2142_Main.gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(ModMT2142_Main.gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = ModMT2142_Main.gudtラジオボックス項目Data

            ReDim .gudt項目Data(ModMT2142_Main.gudt項目Data.Length)
            .gudt項目Data = ModMT2142_Main.gudt項目Data

            ' The report title is Memo1 of item 0, which is field 17 of the title line, with
            ' trailing blanks trimmed. With the default definition "商 品 別 売 上 詳 細 表" becomes the
            ' window text gstrPGMID + "商品別売上詳細表" once full- and half-width spaces are removed,
            ' while the header panel keeps the spaced form.
            ModMT2142_Main.gHeaderTitle = ModMT2142_Main.gudt項目Data(0).mstrMemo1.TrimEnd()

            .Text = gstrPGMID & Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "")

            .CntHP.mcntHP_Init()
            ' Header slots 0 to 8 hold title, company name, version and the store, terminal and
            ' operator captions with their numbers; "####0" drops leading zeros, so store 12 shows
            ' as "12".
            .CntHP.mcntHP_NAME(0) = ModMT2142_Main.gHeaderTitle
            .CntHP.mcntHP_NAME(1) = ModMT2142_Main.gstrIni名称
            .CntHP.mcntHP_NAME(2) = ModMT2142_Main.gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(ModMT2142_Main.gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(ModMT2142_Main.gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(ModMT2142_Main.glngIni担当者, "####0")
            ' A non-blank printer name in the definition goes into header slot 11; the default
            ' definition leaves it empty, so that slot stays as mcntHP_Init set it.
            If Len(Me.mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = Me.mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            '初期表示ファンクションキー設定
            .CntFP.mcntFP_Init()

            '共通処理
            'ファンクション名称設定

            .CntFP.mcntFPintF_FUNC(0) = True
            ' Each key slot gets an enabled flag, a key label, a caption and two colours. F1 and
            ' F5 to F8 start enabled, while F3 and slots 13 and 17 start disabled here and are
            ' switched on with the other keys further down.
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black


            ' Copies the 24 slot flags into the dialog's Fkey array before cntsubFP_Disp(1) draws
            ' the key bar; slot 0 is not copied.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next intI
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            ' The operator is redisplayed zero-padded, so 12 now shows as "00012" instead of the
            ' "####0" form set earlier.
            .CntHP.mcntHP_NAME(8) = Format(ModMT2142_Main.glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' Keys 1, 3, 5 to 8, 13 and 17 are all enabled after the first drawing, and
            ' subFkey_Function then applies the Fkey array; key 17 leads to the settings form in
            ' gFrmプリント範囲_Out.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(13) = True
            .Fkey(17) = True

            .subFkey_Function()

            ' Default store ticks, which the default definition labels 個別店舗 and 店舗合計: with
            ' processing store 99999 both are ticked, otherwise only the first. subプリント実行処理 later
            ' reads chk1_1 and chk1_2 into gblnItemTenpo and gblnAllTenpo.
            If ModMT2142_Main.gintIni処理店舗 = 99999 Then
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True
            Else
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False
            End If

            ' Default radio ticks: option 2 of group 1 and option 1 of group 3, which the default
            ' definition captions 部門別 and 商品番号.
            .gudtラジオボックス項目Data(1).mblnchkNm2_Chk = True
            .gudtラジオボックス項目Data(3).mblnchkNm1_Chk = True

            ' Runs after the defaults so that a command-line period can tick an option of radio
            ' group 2 before the dialog appears.
            Call subCommand_処理()

            ' Blocks until the dialog closes; every function key pressed meanwhile is handled by
            ' gFrmプリント範囲_Out.
            .ShowDialog()
        End With

        ' Closing the host form runs FormClosed and ends Application.Run in Main.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Applies only when radio group 2, the period group, is in use (mintFlag 1). The first
    ''' command-line field picks option 1 to 6; blank, non-numeric, 0, negative or larger values
    ''' tick option 6. With no arguments Split yields one empty field, and "" compares equal to
    ''' Nothing, so option 6 is ticked; "3" ticks option 3, 月次 in the default definition, and "2.5"
    ''' passes IsNumeric and CInt rounds it to 2.
    ''' </summary>
    Private Sub subCommand_処理()
        Dim intX As Integer

        With ModMT2142_Main.gFrmプリント範囲
            intX = 2
            If .gudtラジオボックス項目Data(intX).mintFlag = 1 Then
                If ModMT2142_Main.gudtCommandData(1).mstrCommand = Nothing Then
                    .gudtラジオボックス項目Data(intX).mblnchkNm6_Chk = True
                    Exit Sub
                End If

                If IsNumeric(ModMT2142_Main.gudtCommandData(1).mstrCommand) = False Then
                    .gudtラジオボックス項目Data(intX).mblnchkNm6_Chk = True
                    Exit Sub
                Else
                    ' Zero is caught before the Select, so only values that are not 1 to 6 reach
                    ' Case Else.
                    If CInt(ModMT2142_Main.gudtCommandData(1).mstrCommand) = 0 Then
                        .gudtラジオボックス項目Data(intX).mblnchkNm6_Chk = True
                        Exit Sub
                    End If

                    Select Case CInt(ModMT2142_Main.gudtCommandData(1).mstrCommand)
                        Case 1
                            .gudtラジオボックス項目Data(intX).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(intX).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(intX).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(intX).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(intX).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(intX).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(intX).mblnchkNm6_Chk = True
                            Exit Sub
                    End Select
                End If
            End If

        End With
    End Sub


#End Region

    ''' <summary>
    ''' An existing file is deserialized, closed and parsed. Any exception from deserializing or
    ''' parsing shows message 90 from gobjCommDB when it is found and closes the form, which Load
    ''' then checks. A missing file is first written with the defaults and then parsed from memory.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim objStreamReader As System.IO.StreamReader

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            '' ファイルが存在するとき
            objStreamReader = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try

                Me.mXml画面定義 = _
                    CType(serializer.Deserialize(objStreamReader), XmlData)

                objStreamReader.Close()

                ' Parsing runs inside the same Try, so a line with too few fields or with text in
                ' a numeric slot ends in the same Catch as malformed XML.
                Call Me.subXml_to_項目Data()

            Catch ex As Exception

                With ModMT2142_Main.gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' The reader may already be closed when the parse step threw; a second Close on a
                ' StreamReader does not throw.
                objStreamReader.Close()
                Me.Close()

            End Try

        Else
            '' ファイルが存在しないとき

            'ファイル作成 
            Call Me.subXML_NoFile()

            ' subXML_NoFile sits outside any Try, so if the default file cannot be written the
            ' exception reaches Load instead of the message path above.
            Call Me.subXml_to_項目Data()

        End If

    End Sub

    'XMLファイルが存在しない時にファイルを作成
    Private Sub subXML_NoFile()
        ' Xml名称 is only a legend naming the columns of the item lines; subXml_to_項目Data never
        ' parses it. In every item line field 0 is Dummy and is skipped, and fields 1 to 18 are
        ' read in the order of this legend.
        Me.mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        Me.mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,商 品 別 売 上 詳 細 表                                    ,                  ,"
        ' Traced through sub各項目定義変換処理: Flag "0001" gives mintFlag 1, Key "003", PosX 220, PosY
        ' 124, InitTo "0000000099999" gives 99999 and NnsMaxByte "0000000005" gives 5; mintFlag 1
        ' is what makes sub集計明細_共通項目作成 apply the store range.
        Me.mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        Me.mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        Me.mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0202,0003,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000010,00000000,日付を設定してください。                                   ,                  ,"
        ' Flag "0000" gives mintFlag 0, so sub集計明細_共通項目作成 skips this range filter; the default
        ' 仕入先, 得意先, 担当者, 委託 and レジ lines are also 0, while the other item lines are 1.
        Me.mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        Me.mXml画面定義.Xml分類 = "Dummy,分類*:         ,0001,005,0220,0232,0004,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        Me.mXml画面定義.Xml部門 = "Dummy,部門*:         ,0001,006,0220,0282,0005,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        Me.mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0438,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        Me.mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0001,008,0220,0382,0007,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        Me.mXml画面定義.Xml商品 = "Dummy,商品*:         ,0001,010,0220,0332,0006,0001,0101,00001,0000,商品　　              ,000000001,0000000000001,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        Me.mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        Me.mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        Me.mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0001,009,0220,0432,0008,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        Me.mXml画面定義.Xml委託 = "Dummy,委託   :     　,0000,019,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        Me.mXml画面定義.Xmlレポート = "Dummy,レポート : ,0001,015,0220,0482,0009,0001,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        Me.mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0480,0010,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Checkbox line layout: field 1 flag, 2 group caption, 3 to 6 position and size, then six
        ' option groups of flag, X, Y and caption from field 7 on. In Xmlチェック1 options 1 (個別店舗)
        ' and 2 (店舗合計) have flag 1 and the rest 0.
        Me.mXml画面定義.Xmlチェック1 = "Use     ,1,プリント店舗,220,520,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
        Me.mXml画面定義.Xmlチェック2 = "使用禁止,0,プリント店舗,222,400,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"

        ' Radio lines share the checkbox layout. Xmlラジオ2 lists 日次, 週, 月次, ４半期, 年次 and 期間指定 in the
        ' same order as the period values 1 to 6 used by fncCSV_Write_Head and subプリント実行処理.
        Me.mXml画面定義.Xmlラジオ1 = "　Use     ,1,集計単位　　,820,114,190,200,1,040,030,分類別    ,1,040,070,部門別    ,1,040,110,メーカー別,1,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"
        Me.mXml画面定義.Xmlラジオ2 = "　Use     ,1,期間指定    ,020,114,190,300,1,040,040,日 次     ,1,040,080,週        ,1,040,120,月　次    ,1,040,160,４半期    ,1,040,200,年　次    ,1,040,240,期間指定,,,"
        Me.mXml画面定義.Xmlラジオ3 = "　Use     ,1,集計順位    ,820,340,190,200,1,040,030,商品番号  ,1,040,070,総数量  　,1,040,110,総売上　  ,1,040,150,総粗利　  ,0,040,190,NotUse    ,0,040,240,NotUse  ,,,"

        ' Report header lines supply fields 1 to 30 to sub帳票ヘッダー項目定義変換処理, so each must split into
        ' at least 31 fields; lines C and D are all blank.
        Me.mXml画面定義.Xml帳票ヘッダーA = "Dummy,商品,定番数量,特売数量,総数量,定番売上,特売売上,総売上,定番粗利,特売粗利,総粗利額,商品名称,前年比,前年比,粗利率,粗利率,粗利率,前年比,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーB = "Dummy,商品名称　,        ,　　　　　,　　　　　,前年比    ,          ,          ,前年比    ,粗利率　　,粗利率　　,粗利率　　,前年対比  ,,,,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        Me.mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' An empty printer name leaves header slot 11 untouched in Shown and sets gstrPrinterNm to
        ' "" in subXml_to_項目Data.
        Me.mXml画面定義.Xmlプリンター = ""

        'XML書出
        Dim Writer As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' The stream was opened with append False, so the whole file is overwritten in Shift_JIS;
        ' the next start reads this file back, and edits made to it from then on take the place of
        ' these defaults.
        serializer.Serialize(Writer, mXml画面定義)
        Writer.Close()


    End Sub

    ''' <summary>
    ''' Parses each definition line into its slot: items 0 to 15, checkboxes 1 and 2, radios 1 to 3,
    ''' report headers 1 to 4, then the printer name and the command fields. Slot 0 of the checkbox,
    ''' radio and header arrays is not filled here. The item slot numbers are what later code relies
    ''' on, for example slot 9 is 商品 and slot 12 is クラス in sub集計明細_共通項目作成.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        ModMT2142_Main.gudt項目Data(0).mintHome = 14

        strData = Split(Me.mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)

        strData = Split(Me.mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 1)

        strData = Split(Me.mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, 2)

        strData = Split(Me.mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, 3)

        strData = Split(Me.mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, 4)

        strData = Split(Me.mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, 5)

        strData = Split(Me.mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 6)

        strData = Split(Me.mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 7)

        strData = Split(Me.mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 8)

        strData = Split(Me.mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 9)

        strData = Split(Me.mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, 10)

        strData = Split(Me.mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 11)

        strData = Split(Me.mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, 12)

        strData = Split(Me.mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 13)

        strData = Split(Me.mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, 14)

        strData = Split(Me.mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 15)


        strData = Split(Me.mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, 1)

        strData = Split(Me.mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, 2)


        strData = Split(Me.mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, 1)

        strData = Split(Me.mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, 2)

        strData = Split(Me.mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, 3)


        strData = Split(Me.mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(Me.mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(Me.mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(Me.mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        ModMT2142_Main.gstrPrinterNm = Me.mXml画面定義.Xmlプリンター

        ' The command line is split on commas on both load paths, the file path and the default
        ' path, because both reach this method.
        strData = Split(Me.mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Field 0 goes to slot 1 and so on up to slot 5; extra fields are ignored and missing ones
    ''' leave their slots as they were. For example "3,X" puts "3" in slot 1 and "X" in slot 2, and
    ''' subCommand_処理 reads slot 1.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    ModMT2142_Main.gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    ModMT2142_Main.gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    ModMT2142_Main.gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    ModMT2142_Main.gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    ModMT2142_Main.gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Copies fields 1 to 30 into HeaderNm1 to HeaderNm30 of the given slot; a line with fewer than
    ''' 31 fields throws on the first missing index.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intX As Integer)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm1 = strData(1)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm2 = strData(2)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm3 = strData(3)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm4 = strData(4)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm5 = strData(5)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm6 = strData(6)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm7 = strData(7)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm8 = strData(8)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm9 = strData(9)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm10 = strData(10)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm11 = strData(11)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm12 = strData(12)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm13 = strData(13)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm14 = strData(14)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm15 = strData(15)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm16 = strData(16)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm17 = strData(17)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm18 = strData(18)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm19 = strData(19)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm20 = strData(20)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm21 = strData(21)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm22 = strData(22)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm23 = strData(23)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm24 = strData(24)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm25 = strData(25)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm26 = strData(26)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm27 = strData(27)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm28 = strData(28)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm29 = strData(29)
        ModMT2142_Main.gudt帳票ヘッダー項目Data(intX).mstrHeaderNm30 = strData(30)

    End Sub

    ''' <summary>
    ''' Each field is assigned as text and converted to the member's type by Visual Basic: "062"
    ''' becomes 62 and Boolean text "1" becomes True, "0" False. Text that cannot be converted
    ''' throws, which subXml_画面定義_Read catches on load.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intX As Integer)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintFlag = strData(1)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mstrGbxNm = strData(2)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintLocationX = strData(3)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintLocationY = strData(4)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintSizeWidth = strData(5)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintSizeHeight = strData(6)

        ModMT2142_Main.gudtチェックボックス項目Data(intX).mblnchkNm1Flag = strData(7)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm1_X = strData(8)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm1_Y = strData(9)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mstrchkNm1 = strData(10)

        ModMT2142_Main.gudtチェックボックス項目Data(intX).mblnchkNm2Flag = strData(11)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm2_X = strData(12)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm2_Y = strData(13)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mstrchkNm2 = strData(14)

        ModMT2142_Main.gudtチェックボックス項目Data(intX).mblnchkNm3Flag = strData(15)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm3_X = strData(16)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm3_Y = strData(17)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mstrchkNm3 = strData(18)

        ModMT2142_Main.gudtチェックボックス項目Data(intX).mblnchkNm4Flag = strData(19)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm4_X = strData(20)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm4_Y = strData(21)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mstrchkNm4 = strData(22)

        ModMT2142_Main.gudtチェックボックス項目Data(intX).mblnchkNm5Flag = strData(23)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm5_X = strData(24)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm5_Y = strData(25)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mstrchkNm5 = strData(26)

        ModMT2142_Main.gudtチェックボックス項目Data(intX).mblnchkNm6Flag = strData(27)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm6_X = strData(28)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mintchkNm6_Y = strData(29)
        ModMT2142_Main.gudtチェックボックス項目Data(intX).mstrchkNm6 = strData(30)

    End Sub

    ''' <summary>
    ''' Same field layout and conversions as the checkbox parser: flag, caption and box geometry,
    ''' then six option groups of flag, X, Y and caption.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intX As Integer)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintFlag = strData(1)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mstrGbxNm = strData(2)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintLocationX = strData(3)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintLocationY = strData(4)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintSizeWidth = strData(5)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintSizeHeight = strData(6)

        ModMT2142_Main.gudtラジオボックス項目Data(intX).mblnchkNm1Flag = strData(7)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm1_X = strData(8)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm1_Y = strData(9)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mstrchkNm1 = strData(10)

        ModMT2142_Main.gudtラジオボックス項目Data(intX).mblnchkNm2Flag = strData(11)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm2_X = strData(12)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm2_Y = strData(13)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mstrchkNm2 = strData(14)

        ModMT2142_Main.gudtラジオボックス項目Data(intX).mblnchkNm3Flag = strData(15)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm3_X = strData(16)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm3_Y = strData(17)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mstrchkNm3 = strData(18)

        ModMT2142_Main.gudtラジオボックス項目Data(intX).mblnchkNm4Flag = strData(19)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm4_X = strData(20)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm4_Y = strData(21)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mstrchkNm4 = strData(22)

        ModMT2142_Main.gudtラジオボックス項目Data(intX).mblnchkNm5Flag = strData(23)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm5_X = strData(24)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm5_Y = strData(25)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mstrchkNm5 = strData(26)

        ModMT2142_Main.gudtラジオボックス項目Data(intX).mblnchkNm6Flag = strData(27)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm6_X = strData(28)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mintchkNm6_Y = strData(29)
        ModMT2142_Main.gudtラジオボックス項目Data(intX).mstrchkNm6 = strData(30)

    End Sub

    ''' <summary>
    ''' Fields 1 to 18 fill one item slot. The default store line gives mlngInitFrom 0 and
    ''' mlngInitTo 99999, and the title line (slot 0) supplies Memo1, which Shown turns into the
    ''' report title.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intX As Integer)
        ModMT2142_Main.gudt項目Data(intX).mstrName = strData(1)
        ModMT2142_Main.gudt項目Data(intX).mintFlag = strData(2)
        ModMT2142_Main.gudt項目Data(intX).mintKey = strData(3)
        ModMT2142_Main.gudt項目Data(intX).mintPosX = strData(4)
        ModMT2142_Main.gudt項目Data(intX).mintPosY = strData(5)
        ModMT2142_Main.gudt項目Data(intX).mintIndex = strData(6)
        ModMT2142_Main.gudt項目Data(intX).mintTabStop = strData(7)
        ModMT2142_Main.gudt項目Data(intX).mintHome = strData(8)
        ModMT2142_Main.gudt項目Data(intX).mintOrder = strData(9)
        ModMT2142_Main.gudt項目Data(intX).mintNoteFlag = strData(10)
        ModMT2142_Main.gudt項目Data(intX).mstrNoteContents = strData(11)
        ModMT2142_Main.gudt項目Data(intX).mintToTxtFlag = strData(12)
        ModMT2142_Main.gudt項目Data(intX).mlngInitFrom = strData(13)
        ModMT2142_Main.gudt項目Data(intX).mlngInitTo = strData(14)
        ModMT2142_Main.gudt項目Data(intX).mintNnsMaxByte = strData(15)
        ModMT2142_Main.gudt項目Data(intX).mintCopyFlag = strData(16)
        ModMT2142_Main.gudt項目Data(intX).mstrMemo1 = strData(17)
        ModMT2142_Main.gudt項目Data(intX).mstrMemo2 = strData(18)

    End Sub

    ''' <summary>
    ''' CSV export: a status message, the file choice through gobjCommDB, then the header lines and
    ''' the data rows. Only when every row is written is the success message shown and the chosen
    ''' folder remembered.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intP As Integer


        With ModMT2142_Main.gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' The file dialog title is the report title with full- and half-width spaces removed,
        ' followed by ＣＳＶ書出し.
        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Title = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' With gintIniCSV_WRITE_Last = 1 the dialog starts in the last folder used, which is
        ' updated below after a successful export; otherwise it starts in the configured CSV
        ' folder.
        If ModMT2142_Main.gintIniCSV_WRITE_Last = 1 Then
            ModMT2142_Main.gobjCommDB.mstrCSV_Write_Path = ModMT2142_Main.gstrIniCSV_WRITE_PATHLast '書出パス
        Else
            ModMT2142_Main.gobjCommDB.mstrCSV_Write_Path = ModMT2142_Main.gstrIniCSV_WRITE_PATH '書出パス
        End If

        ' Default file name, for example 商品別売上詳細表_ followed by gstrPGMID and .csv.
        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Name = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv" '初期書出ファイル名
        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"


        ' Sets mintCSV_Write_Status, which decides which of the branches below runs.
        ModMT2142_Main.gobjCommDB.pfcCSV_Write_Main()

        intP = ModMT2142_Main.gobjCommDB.mintCSV_Write_Status
        '0=OK 1=Cancel 2=ファイル名エラー 9=他エラー

        If intP = 0 Then
            ' ＣＳＶ書込み実行

            If Me.fncCSV_Write_Head() = True Then ' ヘッダー部出力 
                ' Data rows are written only after the period header and the column titles have
                ' both succeeded.
                If Me.fncCSV_Write_Item() = True Then ' 明細部出力

                    With ModMT2142_Main.gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                    ' Remembered here and written into the initial settings by FormClosed, so a
                    ' later run with gintIniCSV_WRITE_Last = 1 starts in this folder.
                    ModMT2142_Main.gstrIniCSV_WRITE_PATHLast = ModMT2142_Main.gobjCommDB.mstrCSV_Write_Path '書出過去パス
                End If
            End If

        Else
            If intP = 1 Then
                ' ファイル選択キャンセル
                With ModMT2142_Main.gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'ファイル選択キャンセル
                    End If
                    ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Else
                If intP = 2 Then
                    ' ファイル名エラー
                    With ModMT2142_Main.gobjCommDB
                        If .FncGET_MSG(22, 22) = True Then
                            ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'ファイル名エラー
                        End If
                        ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    End With
                Else
                    ' 他エラー
                    With ModMT2142_Main.gobjCommDB
                        If .FncGET_MSG(20, 20) = True Then
                            ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'CSV書込みエラー
                        End If
                        ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' First CSV line: the spaceless title, the period label taken from gintRbnFlag2 and gstrPGMID,
    ''' for example 商品別売上詳細表(月次)(...). A period value outside 1 to 6 writes an empty line. The
    ''' column-title line is written from inside this function, so True means both lines were
    ''' written.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim rtn As Boolean
        Dim strDataHead As String

        strDataHead = ""

        Select Case ModMT2142_Main.gintRbnFlag2
            Case 1
                strDataHead = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "(日次)(" & ModMT2142_Main.gstrPGMID & ")" & vbNewLine
            Case 2
                strDataHead = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "(週)(" & ModMT2142_Main.gstrPGMID & ")" & vbNewLine
            Case 3
                strDataHead = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "(月次)(" & ModMT2142_Main.gstrPGMID & ")" & vbNewLine
            Case 4
                strDataHead = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "(4半期)(" & ModMT2142_Main.gstrPGMID & ")" & vbNewLine
            Case 5
                strDataHead = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "(年次)(" & ModMT2142_Main.gstrPGMID & ")" & vbNewLine
            Case 6
                strDataHead = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "(期間)(" & ModMT2142_Main.gstrPGMID & ")" & vbNewLine
        End Select

        ' The header line is the only write made with False as the second argument; the title line
        ' and every data line pass True.
        If ModMT2142_Main.gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strDataHead) = True Then
            If Me.fncCSV_Write_Title() = True Then
                rtn = True
            Else
                rtn = False
            End If
        Else
            ' 書込みエラー'
            With ModMT2142_Main.gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            rtn = False
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' Column titles must line up with the data columns built by fncCSV_Write_Item and
    ''' sub日次CSVﾃﾞｰﾀ設定: 6 key columns, 7 more when gintSENMON is 1, then 15 quantity, sales and
    ''' margin columns, 21 or 28 in all.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim rtn As Boolean
        Dim strDataTitle As String

        strDataTitle = ""

        Select Case ModMT2142_Main.gintRbnFlag1
            Case 1
                strDataTitle = "店舗,店舗名称,分類,分類名称,商品,商品名称,"
            Case 2
                strDataTitle = "店舗,店舗名称,部門,部門名称,商品,商品名称,"
            Case 3
                strDataTitle = "店舗,店舗名称,メーカー,マーカー名称,商品,商品名称,"
            Case 4
                strDataTitle = "店舗,店舗名称,クラス,クラス名称,商品,商品名称,"
        End Select

        If ModMT2142_Main.gintSENMON = 1 Then
            strDataTitle = strDataTitle & "ブランド,ブランド名称,品番,カラー,カラー名称,サイズ,サイズ名称,"
        End If

        strDataTitle = strDataTitle & "定番数量,特売数量,総数量,前年対比＿数量,"
        strDataTitle = strDataTitle & "定番売上,特売売上,総売上,前年対比＿売上,"
        strDataTitle = strDataTitle & "定番粗利,粗利率＿定番,特売粗利,粗利率＿特売,総粗利額,粗利率＿総,前年対比"

        If ModMT2142_Main.gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strDataTitle) = True Then
            rtn = True
        Else
            ' 書込みエラー'
            With ModMT2142_Main.gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            rtn = False
        End If

        Return rtn
    End Function

    Private Function fncCSV_Write_Item() As Boolean

        Dim rtn As Boolean
        Dim intPrintCnt As Integer '出力数

        intPrintCnt = 0


        ' Progress bar: slot 0 holds the total row count and slot 1 the rows done so far, redrawn
        ' by cntsubFP_Disp(6) for each row.
        ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPintPbar(0) = ModMT2142_Main.gdtbMain.Rows.Count
        ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intPrintCnt

        rtn = True
        '行数分ループ
        For Each mRow In ModMT2142_Main.gdtbMain.Rows

            intPrintCnt = intPrintCnt + 1
            ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intPrintCnt
            ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            '項目データ作成
            mstrData = ""

            '共通項目

            '店舗
            If CInt(mRow("TENPO")) = 99999 Then
                ' Store 99999 is the all-store total row built in subRowData_Syori; it gets an
                ' empty store code and the caption 店舗合計 instead of a store name.
                mstrData = mstrData & ","
                mstrData = mstrData & "店舗合計,"
            Else
                mstrData = mstrData & mRow("TENPO").ToString & ","
                mstrData = mstrData & gFnc店舗名称取得(CInt(mRow("TENPO"))) & ","
            End If

            ' The SUB column holds the code of the chosen grouping, so its caption and name lookup
            ' follow gintRbnFlag1 just as the column titles do.
            Select Case ModMT2142_Main.gintRbnFlag1
                Case 1
                    'サブ項目
                    '分類
                    mstrData = mstrData & Format(mRow("SUB"), "#0") & ","
                    '分類名称取得 
                    mstrData = mstrData & gFnc分類名称取得(CInt(mRow("SUB"))) & ","
                Case 2
                    'サブ項目
                    '部門
                    mstrData = mstrData & Format(CInt(mRow("SUB")), "#0") & ","
                    '部門名称
                    mstrData = mstrData & gFnc部門名称取得(CInt(mRow("SUB"))) & ","
                Case 3
                    'サブ項目
                    'メーカー
                    mstrData = mstrData & Format(mRow("SUB"), "#0") & ","
                    'ﾒｰｶｰ名称取得 
                    mstrData = mstrData & gFncﾒｰｶｰ名称取得(CInt(mRow("SUB"))) & ","
                Case 4
                    'サブ項目
                    'クラス
                    mstrData = mstrData & Format(mRow("SUB"), "#0") & ","
                    'クラス名称取得 
                    mstrData = mstrData & gFncｸﾗｽ名称取得(CInt(mRow("SUB"))) & ","
            End Select

            '商品
            mstrData = mstrData & mRow("SYOHN").ToString & ","
            ' The product code comes from the SYOHN key column, and the name lookup is keyed by
            ' store and product.
            mstrData = mstrData & gFnc商品名称取得(CInt(mRow("TENPO")), CLng(mRow("SYOHN"))) & ","

            '品コードマスタ項目取得
            If ModMT2142_Main.gintSENMON = 1 Then
                ' The seven brand, colour and size columns are added only when gintSENMON is 1,
                ' matching the extra column titles.
                mstrData = mstrData & Me.fncCSV_HINCOSI_GET(CInt(mRow("TENPO")), CLng(mRow("SYOHN")))
            End If

            '日次・週・月次・４半期・年次・期間

            '日次CSVデータ設定
            Call Me.sub日次CSVﾃﾞｰﾀ設定()


            '終了条件 
            If ModMT2142_Main.gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, mstrData) = True Then
            Else
                ' 書込みエラー'
                With ModMT2142_Main.gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' Export stops at the first failed write and returns False; lines already written
                ' stay in the file, and the success message and folder memory in subＣＳＶ書出処理 are
                ' skipped.
                rtn = False
                Exit For
            End If

        Next

        Return rtn

    End Function

    ''' <summary>
    ''' Builds the seven brand, colour and size columns for one product from the product master,
    ''' keyed by company, store and product code. Success and failure both yield exactly seven
    ''' comma-terminated fields, so the columns stay aligned with the titles.
    ''' </summary>
    Private Function fncCSV_HINCOSI_GET(ByVal intTenpo As Integer, ByVal lngJAN As Long) As String
        Dim strData As String
        strData = ""

        Dim objSyohn As clsSYOHN.mclsSYOHN

        ' The total row's store 99999 is looked up as store 0 in the product master.
        If intTenpo = 99999 Then
            intTenpo = 0
        End If

        objSyohn = ModMT2142_Main.gobjSyohn

        '商品マスタ項目取得
        objSyohn.sub商品_Clear_All()
        objSyohn.mudtSYOHN(0).mintKAISYA = ModMT2142_Main.gintIni会社
        objSyohn.mudtSYOHN(0).mintTENPO = intTenpo
        objSyohn.mudtSYOHN(0).mlngCD = lngJAN
        ' Maker code, maker name and hinban come first; the colour and size numbers are written
        ' only when their select flag is 0, otherwise the field is left blank, and the names are
        ' prefixed with a space.
        If objSyohn.fnc商品_get() = True Then
            strData = strData & Format(objSyohn.mudtSYOHN(0).mintMAKER, "#0") & ","
            strData = strData & ModMT2142_Main.FncMAKER_GET() & ","
            strData = strData & ModMT2142_Main.FncHINBAN_GET() & ","
            '「その他名称マスタ」をチェック
            'カラー選択可否フラグ=1（カラーは選択しない）→商品マスタのカラー枝番に"0"を設定
            If gintColor_Select = 0 Then
                strData = strData & Format(objSyohn.mudtSYOHN(0).mintCOLONO, "#0") & ","
            Else
                strData = strData & ","
            End If
            strData = strData & " " & ModMT2142_Main.FncCOLOR_GET() & ","
            '「その他名称マスタ」をチェック
            'サイズ選択可否フラグ=1（サイズは選択しない）→商品マスタのサイズ枝番に"0"を設定
            If gintSize_Select = 0 Then
                strData = strData & Format(objSyohn.mudtSYOHN(0).mintSIZENO, "#0") & ","
            Else
                strData = strData & ","
            End If
            strData = strData & " " & ModMT2142_Main.FncSIZE_GET() & ","
        Else
            ' Seven empty fields when the product is not found.
            strData = strData & ",,,,,,,"
        End If

        objSyohn = Nothing
        Return strData
    End Function

    ''' <summary>
    ''' Appends the 15 quantity, sales and margin columns for mRow to mstrData; it is used for every
    ''' period choice, since the D_ columns hold the chosen period and the ZD_ columns the same
    ''' period a year earlier. Each ratio is written as 0.00 when either of its operands is zero,
    ''' and the totals are recomputed from the regular and sale parts rather than read from the
    ''' D_TOTAL columns.
    ''' </summary>
    Public Sub sub日次CSVﾃﾞｰﾀ設定()

        '日次CSVデータ設定
        'データ設定
        mstrData = mstrData & mRow("D_KOSU").ToString & ","
        mstrData = mstrData & mRow("D_KOSU_S").ToString & ","
        ' Total quantity is regular plus sale quantity, for example 30 + 10 = 40.
        mstrData = mstrData & (CType(mRow("D_KOSU"), Decimal)) + (CType(mRow("D_KOSU_S"), Decimal)) & ","

        '■前年対比数量
        Dim decKEI_HIRU As Decimal = 0
        Dim decZENNEN_KEI_HIRU As Decimal = 0
        decKEI_HIRU = CType(mRow("D_KOSU"), Decimal) + CType(mRow("D_KOSU_S"), Decimal)
        decZENNEN_KEI_HIRU = CType(mRow("ZD_KOSU"), Decimal) + CType(mRow("ZD_KOSU_S"), Decimal)

        ' Year-on-year quantity: 40 this period against 32 a year earlier gives 125.00; when
        ' either side is 0 the column is 0.00, so no division by zero occurs.
        If decKEI_HIRU = 0 Or decZENNEN_KEI_HIRU = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((decKEI_HIRU / decZENNEN_KEI_HIRU) * 100, "###0.00") & ","
        End If


        mstrData = mstrData & mRow("D_URKEI").ToString & ","
        mstrData = mstrData & mRow("D_URKEI_S").ToString & ","
        ' Total sales are regular plus sale sales, the same sum that the year-on-year sales ratio
        ' below divides.
        mstrData = mstrData & (CType(mRow("D_URKEI"), Decimal)) + (CType(mRow("D_URKEI_S"), Decimal)) & ","


        '■前年対比売上
        Dim decUri_Hiru As Decimal = 0
        Dim decZENNEN_Uri_HIRU As Decimal = 0


        decUri_Hiru = CType(mRow("D_URKEI"), Decimal) + CType(mRow("D_URKEI_S"), Decimal)
        decZENNEN_Uri_HIRU = CType(mRow("ZD_URKEI"), Decimal) + CType(mRow("ZD_URKEI_S"), Decimal)

        ' Year-on-year sales: 1500 against 1200 gives 125.00, and a zero on either side gives
        ' 0.00.
        If decUri_Hiru = 0 Or decZENNEN_Uri_HIRU = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((decUri_Hiru / decZENNEN_Uri_HIRU) * 100, "###0.00") & ","
        End If

        '粗利額定番
        'データ設定
        mstrData = mstrData & mRow("D_SORI").ToString & ","
        '粗利率定番
        If CType(mRow("D_SORI"), Decimal) = 0 Or CType(mRow("D_URKEI"), Decimal) = 0 Then
            ' Regular margin rate: D_SORI 200 on D_URKEI 1000 gives 20.00; a zero margin or zero
            ' sales writes 0.00.
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((CType(mRow("D_SORI"), Decimal) / CType(mRow("D_URKEI"), Decimal)) * 100, "###0.00") & ","
        End If

        mstrData = mstrData & mRow("D_SORI_S").ToString & ","

        '粗利率特売
        If CType(mRow("D_SORI_S"), Decimal) = 0 Or CType(mRow("D_URKEI_S"), Decimal) = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            ' Sale margin rate, computed the same way from the _S columns: 100 on 500 gives 20.00.
            mstrData = mstrData & Format((CType(mRow("D_SORI_S"), Decimal) / CType(mRow("D_URKEI_S"), Decimal)) * 100, "###0.00") & ","
        End If
        ' Total margin is regular plus sale margin, for example 200 + 100 = 300.
        mstrData = mstrData & (CType(mRow("D_SORI"), Decimal) + CType(mRow("D_SORI_S"), Decimal)) & ","
        '■粗利率総
        Dim decSORI_KEI_HIRU As Decimal = 0
        Dim decZENNEN_UR_KEI_HIRU As Decimal = 0
        decSORI_KEI_HIRU = CType(mRow("D_SORI"), Decimal) + CType(mRow("D_SORI_S"), Decimal)
        ' The divisor is this period's total sales, D_URKEI plus D_URKEI_S, so the column is the
        ' total margin rate: 300 on 1500 gives 20.00.
        decZENNEN_UR_KEI_HIRU = CType(mRow("D_URKEI"), Decimal) + CType(mRow("D_URKEI_S"), Decimal)

        If decSORI_KEI_HIRU = 0 Or decZENNEN_UR_KEI_HIRU = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((decSORI_KEI_HIRU / decZENNEN_UR_KEI_HIRU) * 100, "###0.00") & ","
        End If


        '■前年対比 
        Dim decZENNEN_SORI_HIRU As Decimal = 0

        ' The last column compares this period's total margin with the prior-year total margin:
        ' 300 against 250 gives 120.00, and a negative margin on one side gives a negative
        ' percentage.
        decZENNEN_SORI_HIRU = CType(mRow("ZD_SORI"), Decimal) + CType(mRow("ZD_SORI_S"), Decimal)

        If decSORI_KEI_HIRU = 0 Or decZENNEN_SORI_HIRU = 0 Then
            mstrData = mstrData & Format(0, "###0.00") & ","
        Else
            mstrData = mstrData & Format((decSORI_KEI_HIRU / decZENNEN_SORI_HIRU) * 100, "###0.00") & ","
        End If


    End Sub

    ''' <summary>
    ''' Defines gdtbMain. Reset removes the previous columns and constraints as well as the rows, so
    ''' the columns below can be added again without a duplicate-name error.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        Dim dclPKey(2) As DataColumn

        '基本データ更新テーブル
        ModMT2142_Main.gdtbMain.Reset()
        ModMT2142_Main.gdtbMain.Clear()

        ' The three key columns form the primary key that subRowData_Syori searches with
        ' Rows.Find; adding a second row with the same key would throw, which is why every row is
        ' looked up first.
        dclPKey(0) = ModMT2142_Main.gdtbMain.Columns.Add("TENPO", GetType(Integer))
        dclPKey(1) = ModMT2142_Main.gdtbMain.Columns.Add("SUB", GetType(Integer))
        dclPKey(2) = ModMT2142_Main.gdtbMain.Columns.Add("SYOHN", GetType(Long))
        ModMT2142_Main.gdtbMain.Columns("TENPO").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns("SUB").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns("SYOHN").DefaultValue = 0
        ModMT2142_Main.gdtbMain.PrimaryKey = dclPKey

        ' Every amount column defaults to 0, so subMain_Insert can add onto a new row with CDec; a
        ' DBNull value there would make CDec throw.
        ModMT2142_Main.gdtbMain.Columns.Add("D_KOSU", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_KOSU").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("D_URKEI", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_URKEI").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("D_SORI", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_SORI").DefaultValue = 0

        ModMT2142_Main.gdtbMain.Columns.Add("D_KOSU_S", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_KOSU_S").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("D_URKEI_S", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_URKEI_S").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("D_SORI_S", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_SORI_S").DefaultValue = 0

        ' The D_TOTAL columns are what subｿｰﾄ順設定 sorts on when ranking by quantity, sales or
        ' margin.
        ModMT2142_Main.gdtbMain.Columns.Add("D_TOTAL_KOSU", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_TOTAL_KOSU").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("D_TOTAL_URKEI", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_TOTAL_URKEI").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("D_TOTAL_SORI", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("D_TOTAL_SORI").DefaultValue = 0

        ' ZD_ columns mirror the D_ columns for the same period a year earlier and are filled only
        ' by intType 2.
        ModMT2142_Main.gdtbMain.Columns.Add("ZD_KOSU", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_KOSU").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("ZD_URKEI", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_URKEI").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("ZD_SORI", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_SORI").DefaultValue = 0

        ModMT2142_Main.gdtbMain.Columns.Add("ZD_KOSU_S", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_KOSU_S").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("ZD_URKEI_S", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_URKEI_S").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("ZD_SORI_S", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_SORI_S").DefaultValue = 0

        ModMT2142_Main.gdtbMain.Columns.Add("ZD_TOTAL_KOSU", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_TOTAL_KOSU").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("ZD_TOTAL_URKEI", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_TOTAL_URKEI").DefaultValue = 0
        ModMT2142_Main.gdtbMain.Columns.Add("ZD_TOTAL_SORI", GetType(Decimal))
        ModMT2142_Main.gdtbMain.Columns("ZD_TOTAL_SORI").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Lookup table keyed by store and product with a NAME column. It is only cleared, not reset,
    ''' so the columns are added on each call and the method can run once per table instance, as
    ''' Load does.
    ''' </summary>
    Private Sub subSyohn_SubDataTable_set()
        Dim dclPKey(1) As DataColumn

        '型名マスタ・サブアイテム抽出用テーブル
        ModMT2142_Main.gdtbSyohn_Sub.Clear()

        dclPKey(0) = ModMT2142_Main.gdtbSyohn_Sub.Columns.Add("TENPO", GetType(Integer))
        dclPKey(1) = ModMT2142_Main.gdtbSyohn_Sub.Columns.Add("SYOHN", GetType(Long))
        ModMT2142_Main.gdtbSyohn_Sub.Columns("TENPO").DefaultValue = 0
        ModMT2142_Main.gdtbSyohn_Sub.Columns("SYOHN").DefaultValue = 0
        ModMT2142_Main.gdtbSyohn_Sub.PrimaryKey = dclPKey

        ModMT2142_Main.gdtbSyohn_Sub.Columns.Add("NAME", GetType(String))
        ModMT2142_Main.gdtbSyohn_Sub.Columns("NAME").DefaultValue = ""

    End Sub

    ''' <summary>
    ''' Both types read gudtOutTable_1 as it stands when the call is made; intType only decides
    ''' whether the amounts go to the D_ or the ZD_ columns. Each call therefore has to follow its
    ''' own ShowDialog of gFrm集計明細, before the next run.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)
        Dim intC As Integer
        Dim intROW As Integer


        With ModMT2142_Main.gFrm集計明細

            Select Case intType
                Case 1
                    ' An empty output table gives Count 0, and the loop then runs no iterations.
                    intROW = .gudtOutTable_1.Rows.Count()
                    For intC = 0 To intROW - 1
                        Call subRowData_Syori(1, .gudtOutTable_1.Rows(intC))
                    Next
                Case 2
                    intROW = .gudtOutTable_1.Rows.Count()
                    For intC = 0 To intROW - 1
                        Call subRowData_Syori(2, .gudtOutTable_1.Rows(intC))
                    Next
            End Select

        End With

    End Sub

    ''' <summary>
    ''' Turns one aggregation row into gItemData and adds it to gdtbMain under the row's own store,
    ''' under store 99999, or both, according to the two store ticks.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intType As Integer, ByVal dROW As DataRow)

        Dim Data(2) As Object
        Dim drwFind As DataRow

        ' gItemData is shared state that subMain_Insert and subMain_Update read, so it is filled
        ' completely before either of them is called.
        ModMT2142_Main.gItemData.intTENPO = dROW("GTENPO")
        ' The SUB key follows the grouping: 1 reads GBUNRI, 2 GBUMON, 3 GMAKER and 4 GCLASS,
        ' matching the grouping chosen in sub集計明細_共通項目作成.
        Select Case ModMT2142_Main.gintRbnFlag1
            Case 1
                ModMT2142_Main.gItemData.intSub = dROW("GBUNRI")
                ModMT2142_Main.gItemData.lngSyohn = dROW("GSYOHN")
            Case 2
                ModMT2142_Main.gItemData.intSub = dROW("GBUMON")
                ModMT2142_Main.gItemData.lngSyohn = dROW("GSYOHN")
            Case 3
                ModMT2142_Main.gItemData.intSub = dROW("GMAKER")
                ModMT2142_Main.gItemData.lngSyohn = dROW("GSYOHN")
            Case 4
                ModMT2142_Main.gItemData.intSub = dROW("GCLASS")
                ModMT2142_Main.gItemData.lngSyohn = dROW("GSYOHN")
        End Select

        ModMT2142_Main.gItemData.decKosu = dROW("URIALL_S_KOSU")
        ModMT2142_Main.gItemData.decUrkei = dROW("URIALL_S_URKEI")
        ' Margin is sales minus DKEI, for example 1000 − 700 = 300; the sale margin below uses the
        ' _S columns the same way.
        ModMT2142_Main.gItemData.decSori = CDec(dROW("URIALL_S_URKEI")) - CDec(dROW("URIALL_S_DKEI"))

        ModMT2142_Main.gItemData.decKosu_S = dROW("URIALL_S_KOSU_S")
        ModMT2142_Main.gItemData.decUrkei_S = dROW("URIALL_S_URKEI_S")
        ModMT2142_Main.gItemData.decSori_S = CDec(dROW("URIALL_S_URKEI_S")) - CDec(dROW("URIALL_S_DKEI_S"))

        ' The totals are regular plus sale values; with sales of 1000 and 500 and DKEI of 700 and
        ' 400, the total margin is 300 + 100 = 400.
        ModMT2142_Main.gItemData.decTotal_Kosu = CDec(dROW("URIALL_S_KOSU")) + CDec(dROW("URIALL_S_KOSU_S"))
        ModMT2142_Main.gItemData.decTotal_Urkei = CDec(dROW("URIALL_S_URKEI")) + CDec(dROW("URIALL_S_URKEI_S"))
        ModMT2142_Main.gItemData.decTotal_Sori = CDec(dROW("URIALL_S_URKEI")) - CDec(dROW("URIALL_S_DKEI")) + CDec(dROW("URIALL_S_URKEI_S")) - CDec(dROW("URIALL_S_DKEI_S"))

        ' The per-store row is handled first, because the next block overwrites intTENPO with
        ' 99999.
        If ModMT2142_Main.gblnItemTenpo = True Then
            Data(0) = ModMT2142_Main.gItemData.intTENPO
            Data(1) = ModMT2142_Main.gItemData.intSub
            Data(2) = ModMT2142_Main.gItemData.lngSyohn
            ' Find takes the key values in primary-key column order: TENPO, SUB, SYOHN.
            drwFind = ModMT2142_Main.gdtbMain.Rows.Find(Data)
            If drwFind Is Nothing Then
                Call subMain_Insert(intType)
            Else
                Call subMain_Update(intType, drwFind)
            End If
        End If

        If ModMT2142_Main.gblnAllTenpo = True Then
            ' Rows from every store with the same SUB and SYOHN merge into the one key (99999,
            ' SUB, SYOHN); store 1 selling 5 and store 2 selling 3 give a total row of 8.
            ModMT2142_Main.gItemData.intTENPO = 99999
            Data(0) = ModMT2142_Main.gItemData.intTENPO
            Data(1) = ModMT2142_Main.gItemData.intSub
            Data(2) = ModMT2142_Main.gItemData.lngSyohn
            drwFind = ModMT2142_Main.gdtbMain.Rows.Find(Data)
            If drwFind Is Nothing Then
                Call subMain_Insert(intType)
            Else
                Call subMain_Update(intType, drwFind)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The key is set and the amounts are added onto the column defaults of 0 before Rows.Add, so
    ''' the row never enters the table half-filled; a new row already carries those defaults while
    ''' detached.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer)
        Dim drwNew As DataRow

        drwNew = ModMT2142_Main.gdtbMain.NewRow

        drwNew("TENPO") = ModMT2142_Main.gItemData.intTENPO
        drwNew("SUB") = ModMT2142_Main.gItemData.intSub
        drwNew("SYOHN") = ModMT2142_Main.gItemData.lngSyohn

        Call subMain_Update(intType, drwNew)

        ModMT2142_Main.gdtbMain.Rows.Add(drwNew)

    End Sub

    ''' <summary>
    ''' Adds gItemData to the row: type 1 to the D_ columns, type 2 to the ZD_ columns, and any
    ''' other type changes nothing. Repeated source rows for one key add up, so each column holds
    ''' the sum for that store, group and product.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow)

        Select Case intType
            Case 1
                rowFind("D_KOSU") = CDec(rowFind("D_KOSU")) + ModMT2142_Main.gItemData.decKosu
                rowFind("D_URKEI") = CDec(rowFind("D_URKEI")) + ModMT2142_Main.gItemData.decUrkei
                rowFind("D_SORI") = CDec(rowFind("D_SORI")) + ModMT2142_Main.gItemData.decSori

                rowFind("D_KOSU_S") = CDec(rowFind("D_KOSU_S")) + ModMT2142_Main.gItemData.decKosu_S
                rowFind("D_URKEI_S") = CDec(rowFind("D_URKEI_S")) + ModMT2142_Main.gItemData.decUrkei_S
                rowFind("D_SORI_S") = CDec(rowFind("D_SORI_S")) + ModMT2142_Main.gItemData.decSori_S

                rowFind("D_TOTAL_KOSU") = CDec(rowFind("D_TOTAL_KOSU")) + ModMT2142_Main.gItemData.decTotal_Kosu
                rowFind("D_TOTAL_URKEI") = CDec(rowFind("D_TOTAL_URKEI")) + ModMT2142_Main.gItemData.decTotal_Urkei
                rowFind("D_TOTAL_SORI") = CDec(rowFind("D_TOTAL_SORI")) + ModMT2142_Main.gItemData.decTotal_Sori
            Case 2
                rowFind("ZD_KOSU") = CDec(rowFind("ZD_KOSU")) + ModMT2142_Main.gItemData.decKosu
                rowFind("ZD_URKEI") = CDec(rowFind("ZD_URKEI")) + ModMT2142_Main.gItemData.decUrkei
                rowFind("ZD_SORI") = CDec(rowFind("ZD_SORI")) + ModMT2142_Main.gItemData.decSori

                rowFind("ZD_KOSU_S") = CDec(rowFind("ZD_KOSU_S")) + ModMT2142_Main.gItemData.decKosu_S
                rowFind("ZD_URKEI_S") = CDec(rowFind("ZD_URKEI_S")) + ModMT2142_Main.gItemData.decUrkei_S
                rowFind("ZD_SORI_S") = CDec(rowFind("ZD_SORI_S")) + ModMT2142_Main.gItemData.decSori_S

                rowFind("ZD_TOTAL_KOSU") = CDec(rowFind("ZD_TOTAL_KOSU")) + ModMT2142_Main.gItemData.decTotal_Kosu
                rowFind("ZD_TOTAL_URKEI") = CDec(rowFind("ZD_TOTAL_URKEI")) + ModMT2142_Main.gItemData.decTotal_Urkei
                rowFind("ZD_TOTAL_SORI") = CDec(rowFind("ZD_TOTAL_SORI")) + ModMT2142_Main.gItemData.decTotal_Sori
        End Select

    End Sub

    ''' <summary>
    ''' Handles a function key from gFrmプリント範囲, where intKey is the key number. The three radio
    ''' groups are read into gintRbnFlag1–3 first, each 0 when nothing is ticked, because every output
    ''' path below uses them.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal intKey As Integer)

        Dim uFrmPrint As mFrmRptPrint
        Dim intPrintFile As Integer


        ' A print form is created on every key press, and only the print and PDF paths show and
        ' dispose it.
        uFrmPrint = New mFrmRptPrint

        With ModMT2142_Main.gFrmプリント範囲

            ' The progress bar and the message line are cleared before any key is handled.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)


            ModMT2142_Main.gintRbnFlag1 = 0
            ModMT2142_Main.gintRbnFlag2 = 0
            ModMT2142_Main.gintRbnFlag3 = 0
            If ModMT2142_Main.gFrmプリント範囲.rbn1_1.Checked = True Then
                ModMT2142_Main.gintRbnFlag1 = 1
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn1_2.Checked = True Then
                ModMT2142_Main.gintRbnFlag1 = 2
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn1_3.Checked = True Then
                ModMT2142_Main.gintRbnFlag1 = 3
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn1_4.Checked = True Then
                ModMT2142_Main.gintRbnFlag1 = 4
            End If

            If ModMT2142_Main.gFrmプリント範囲.rbn2_1.Checked = True Then
                ModMT2142_Main.gintRbnFlag2 = 1
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn2_2.Checked = True Then
                ModMT2142_Main.gintRbnFlag2 = 2
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn2_3.Checked = True Then
                ModMT2142_Main.gintRbnFlag2 = 3
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn2_4.Checked = True Then
                ModMT2142_Main.gintRbnFlag2 = 4
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn2_5.Checked = True Then
                ModMT2142_Main.gintRbnFlag2 = 5
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn2_6.Checked = True Then
                ModMT2142_Main.gintRbnFlag2 = 6
            End If

            '集計順位
            If ModMT2142_Main.gFrmプリント範囲.rbn3_1.Checked = True Then
                ModMT2142_Main.gintRbnFlag3 = 1
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn3_2.Checked = True Then
                ModMT2142_Main.gintRbnFlag3 = 2
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn3_3.Checked = True Then
                ModMT2142_Main.gintRbnFlag3 = 3
            ElseIf ModMT2142_Main.gFrmプリント範囲.rbn3_4.Checked = True Then
                ModMT2142_Main.gintRbnFlag3 = 4
            End If


            ModMT2142_Main.gintRbn1_Type = ModMT2142_Main.gintRbnFlag1
            ModMT2142_Main.gintRbn2_Type = ModMT2142_Main.gintRbnFlag2
            ModMT2142_Main.gintRbn3_Type = ModMT2142_Main.gintRbnFlag3

            Select Case intKey
                ' Key 17 opens the settings form modally, then the key bar is redrawn.
                Case 17
                    Dim uFrmMT2142_設定 As FrmMT2142_設定
                    uFrmMT2142_設定 = New FrmMT2142_設定
                    uFrmMT2142_設定.ShowDialog()
                    uFrmMT2142_設定.Dispose()
                    uFrmMT2142_設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case 1  ' 終了

                    ' The operator held by the dialog is copied back so FormClosed saves it;
                    ' closing the dialog also ends the ShowDialog call in Shown.
                    ModMT2142_Main.glngIni担当者 = .glngIni担当者

                    .Close()

                    Me.Close()

                ' Keys 5 to 8 share one pattern: check the inputs, aggregate, then act only when
                ' rows remain; the aggregation step itself shows the no-data message.
                Case 5 'F5 表示（即印刷）
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        '対象データ件数が0件かどうかのチェック
                        If mdecRec_Cnt > 0 Then
                            ' gintPrintType tells mFrmRptPrint which key started it: 1 for F5, 2
                            ' for F6, 3 for F7.
                            ModMT2142_Main.gintPrintType = 1
                            uFrmPrint.ShowDialog()
                            uFrmPrint.Dispose()
                            uFrmPrint = Nothing
                        End If
                    End If

                Case 6 'F6 即印字
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        '対象データ件数が0件かどうかのチェック
                        If mdecRec_Cnt > 0 Then

                            With ModMT2142_Main.gobjCommDB
                                ' Messages 24 and 25 from gobjCommDB bracket the print, and
                                ' Refresh repaints the key bar while the print form is running.
                                If .FncGET_MSG(24, 24) = True Then
                                    ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ModMT2142_Main.gFrmプリント範囲.CntFP.Refresh()


                            ModMT2142_Main.gintPrintType = 2
                            uFrmPrint.ShowDialog()
                            uFrmPrint.Dispose()
                            uFrmPrint = Nothing

                            With ModMT2142_Main.gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ModMT2142_Main.gFrmプリント範囲.CntFP.Refresh()
                        End If
                    End If

                Case 7 'F7 ＰＤＦ出力
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        If mdecRec_Cnt > 0 Then

                            With ModMT2142_Main.gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'ＰＤＦファイル作成中・・・
                                End If
                            End With
                            ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The PDF file choice comes first, and the print form is shown with
                            ' type 3 only when the status is 0; on cancel or error the message set
                            ' by fncPDFFile_Out remains.
                            intPrintFile = Me.fncPDFFile_Out()

                            If intPrintFile = 0 Then
                                ModMT2142_Main.gintPrintType = 3
                                uFrmPrint.ShowDialog()
                                uFrmPrint.Dispose()
                                uFrmPrint = Nothing
                            End If
                        Else
                            With ModMT2142_Main.gobjCommDB
                                ' With no rows the message line is emptied; the no-data message
                                ' box has already been shown by subプリント実行処理.
                                ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case 8 'F8 ＣＳＶ書出し
                    If fnc実行条件チェック() = True Then
                        Call subプリント実行処理()
                        '対象データ件数が0件かどうかのチェック
                        If mdecRec_Cnt > 0 Then
                            Call subＣＳＶ書出処理()
                        Else
                            ' The same clearing of the message line when the aggregation found no
                            ' rows to export.
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
            End Select

        End With

        intKey = 0
    End Sub

    ''' <summary>
    ''' Refuses to run when the dialog reports an input error or neither store box is ticked,
    ''' showing message 17; with neither tick subRowData_Syori would add no rows at all.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        Dim blnRtn As Boolean

        blnRtn = True

        With ModMT2142_Main.gFrmプリント範囲
            If .mblnERR_On = True Then
                With ModMT2142_Main.gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnRtn = False
                Return blnRtn
            End If

            If .chk1_1.Checked = False And .chk1_2.Checked = False Then

                With ModMT2142_Main.gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnRtn = False
                Return blnRtn
            End If

        End With

        Return blnRtn

    End Function

    Private Sub sub集計明細_共通項目作成()

        With ModMT2142_Main.gFrm集計明細

            ' Called before each aggregation run. The caller sets the date range in gPara基本(1)
            ' after this call, so the order of this call, the date assignment and ShowDialog has
            ' to be kept.
            .subPara_new()
            .gintDataTableNo = 1

            '日付指定無し
            .gintBaraType = 0
            '検索画面表示しない
            .gblnFrmDisp = True
            '棚卸日付　00000000
            .gintTanaDate = 0
            '店舗
            .gPara基本(3).intGroup = 0

            '分類選択
            Select Case ModMT2142_Main.gintRbnFlag1
                ' The chosen grouping's parameter gets group 1 and product (index 10) group 2:
                ' index 5 for grouping 1, 6 for 2, 8 for 3 and 9 for 4.
                Case 1
                    .gPara基本(5).intGroup = 1
                    .gPara基本(10).intGroup = 2
                Case 2
                    .gPara基本(6).intGroup = 1
                    .gPara基本(10).intGroup = 2
                Case 3
                    .gPara基本(8).intGroup = 1
                    .gPara基本(10).intGroup = 2
                Case 4
                    .gPara基本(9).intGroup = 1
                    .gPara基本(10).intGroup = 2
            End Select

            '集計区分（通常売上）
            .gPara取得(52).blnGetFlag = True

            .gPara明細(1).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True

            .gPara明細(13).blnGetFlag = True
            .gPara明細(14).blnGetFlag = True
            .gPara明細(16).blnGetFlag = True

            ' An Oracle optimizer index hint is placed in hint slot 4 of the aggregation
            ' parameters.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            'WHERE句変数設定
            '店舗
            If ModMT2142_Main.gudt項目Data(1).mintFlag = 1 Then
                ' Store filter: with processing store 99999 the dialog range is used, and 0 to
                ' 99999 or more means no store WHERE; any other processing store limits the run to
                ' that single store. When item 1's flag is not 1 the store WHERE is not touched
                ' here.
                If ModMT2142_Main.gintIni処理店舗 = 99999 Then
                    ' CLng throws on empty or non-numeric text, so these boxes must hold numbers
                    ' when F5 to F8 are pressed.
                    If CLng(ModMT2142_Main.gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = ModMT2142_Main.gFrmプリント範囲.txt店舗From.Text
                        .gPara基本(3).lngTo = ModMT2142_Main.gFrmプリント範囲.txt店舗To.Text
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = ModMT2142_Main.gintIni処理店舗
                    .gPara基本(3).lngTo = ModMT2142_Main.gintIni処理店舗
                End If

            End If

            '取柿コード
            .gPara基本(1).blnWhereFlag = True

            '大分類
            If ModMT2142_Main.gudt項目Data(4).mintFlag = 1 Then
                ' The same rule holds for each range below: From 0 with To at or above the field's
                ' maximum, here 9999, counts as everything and leaves the WHERE off.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    .gPara基本(4).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txt大分類From.Text)
                    .gPara基本(4).lngTo = CLng(ModMT2142_Main.gFrmプリント範囲.txt大分類To.Text)
                End If
            End If

            '分類
            If ModMT2142_Main.gudt項目Data(5).mintFlag = 1 Then
                If CLng(ModMT2142_Main.gFrmプリント範囲.txt分類From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    .gPara基本(5).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txt分類From.Text)
                    .gPara基本(5).lngTo = CLng(ModMT2142_Main.gFrmプリント範囲.txt分類To.Text)
                End If
            End If

            '部門
            If ModMT2142_Main.gudt項目Data(6).mintFlag = 1 Then
                If CLng(ModMT2142_Main.gFrmプリント範囲.txt部門From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                Else
                    .gPara基本(6).blnWhereFlag = True
                    .gPara基本(6).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txt部門From.Text)
                    .gPara基本(6).lngTo = CLng(ModMT2142_Main.gFrmプリント範囲.txt部門To.Text)
                End If
            End If

            '仕入先
            If ModMT2142_Main.gudt項目Data(7).mintFlag = 1 Then
                ' 仕入先 uses item 7 and parameter 7, with 999999 as its full-range limit.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                Else
                    .gPara基本(7).blnWhereFlag = True
                    .gPara基本(7).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txt仕入先From.Text)
                    .gPara基本(7).lngTo = ModMT2142_Main.gFrmプリント範囲.txt仕入先To.Text
                End If
            End If

            'メーカー
            If ModMT2142_Main.gudt項目Data(8).mintFlag = 1 Then
                ' メーカー uses item 8 and parameter 8, with 999999999 as its full-range limit.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                Else
                    .gPara基本(8).blnWhereFlag = True
                    .gPara基本(8).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txtメーカーFrom.Text)
                    .gPara基本(8).lngTo = ModMT2142_Main.gFrmプリント範囲.txtメーカーTo.Text
                End If
            End If

            'クラス
            If ModMT2142_Main.gudt項目Data(12).mintFlag = 1 Then
                ' Item and parameter numbers differ from here on: クラス is item 12 but parameter 9.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    .gPara基本(9).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txtクラスFrom.Text)
                    .gPara基本(9).lngTo = ModMT2142_Main.gFrmプリント範囲.txtクラスTo.Text
                End If
            End If

            '商品
            If ModMT2142_Main.gudt項目Data(9).mintFlag = 1 Then
                ' 商品 is item 9 but parameter 10, the same parameter that gets group 2 above.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txt商品From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    .gPara基本(10).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txt商品From.Text)
                    .gPara基本(10).lngTo = ModMT2142_Main.gFrmプリント範囲.txt商品To.Text
                End If
            End If

            '担当者
            If ModMT2142_Main.gudt項目Data(11).mintFlag = 1 Then
                ' 担当者 is item 11 and parameter 11.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    .gPara基本(11).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txt担当者From.Text)
                    .gPara基本(11).lngTo = ModMT2142_Main.gFrmプリント範囲.txt担当者To.Text
                End If
            End If

            '得意先
            If ModMT2142_Main.gudt項目Data(10).mintFlag = 1 Then
                ' 得意先 is item 10 but parameter 12.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    .gPara基本(12).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txt得意先From.Text)
                    .gPara基本(12).lngTo = ModMT2142_Main.gFrmプリント範囲.txt得意先To.Text
                End If
            End If

            '委託
            If ModMT2142_Main.gudt項目Data(13).mintFlag = 1 Then
                ' 委託 is item 13 but parameter 19, and its filter is skipped only when To equals
                ' 999999999 exactly.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txt委託From.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                Else
                    .gPara基本(19).blnWhereFlag = True
                    .gPara基本(19).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txt委託From.Text)
                    .gPara基本(19).lngTo = CLng(ModMT2142_Main.gFrmプリント範囲.txt委託To.Text)
                End If
            End If

            'レポート
            If ModMT2142_Main.gudt項目Data(14).mintFlag = 1 Then
                ' レポート is item 14 but parameter 15.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                Else
                    .gPara基本(15).blnWhereFlag = True
                    .gPara基本(15).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txtレポートFrom.Text)
                    .gPara基本(15).lngTo = CLng(ModMT2142_Main.gFrmプリント範囲.txtレポートTo.Text)
                End If
            End If

            'レジ
            If ModMT2142_Main.gudt項目Data(15).mintFlag = 1 Then
                ' レジ is item 15 but parameter 20.
                If CLng(ModMT2142_Main.gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(ModMT2142_Main.gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    .gPara基本(20).lngFrom = CLng(ModMT2142_Main.gFrmプリント範囲.txtレジFrom.Text)
                    .gPara基本(20).lngTo = CLng(ModMT2142_Main.gFrmプリント範囲.txtレジTo.Text)
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Reuses gobjCommDB's CSV file-choice settings with a PDF title, name and filter, shows the
    ''' matching status message and returns the status, so the caller prints to PDF only when it is
    ''' 0.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer
        Dim intP As Integer

        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Title = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        ' The PDF always starts in the configured PDF folder, and no last-used folder is stored
        ' for it.
        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Path = ModMT2142_Main.gstrIniPDF_PATH '書出パス
        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Name = Replace(Replace(ModMT2142_Main.gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        ModMT2142_Main.gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ModMT2142_Main.gobjCommDB.pfcCSV_Write_Main()

        intP = ModMT2142_Main.gobjCommDB.mintCSV_Write_Status
        '0=OK 1=Cancel 2=ファイル名エラー 9=他エラー

        If intP = 0 Then
            With ModMT2142_Main.gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'ＰＤＦファイルを作成しました。
                End If
            End With
            ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            If intP = 1 Then
                ' ファイル選択キャンセル
                With ModMT2142_Main.gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'ファイル選択キャンセル
                    End If
                End With
                ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Else
                If intP = 2 Then
                    ' ファイル名エラー
                    With ModMT2142_Main.gobjCommDB
                        If .FncGET_MSG(23, 23) = True Then
                            ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'ファイル名エラー
                        End If
                    End With
                    ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                Else
                    ' 他エラー
                    With ModMT2142_Main.gobjCommDB
                        If .FncGET_MSG(20, 20) = True Then
                            ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'ＰＤＦ書込みエラー
                        End If
                    End With
                    ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End If
            End If
        End If

        Return intP

    End Function

    ''' <summary>
    ''' Sort expression for the ranking radio: rows always group by store, then by SUB, so store
    ''' 99999, the largest store code, sorts last. Choice 3, for example, lists each group's
    ''' products by total sales, highest first, with product code breaking ties. A ranking value
    ''' outside 1 to 4 leaves the expression empty, and the view keeps table order.
    ''' </summary>
    Public Sub subｿｰﾄ順設定()
        mstrSort = ""
        Select Case ModMT2142_Main.gintRbnFlag3
            Case 1
                '商品美番
                mstrSort = "TENPO , SUB , SYOHN "
            Case 2
                '数量
                mstrSort = "TENPO , SUB , D_TOTAL_KOSU DESC , SYOHN "
            Case 3
                '売上
                mstrSort = "TENPO , SUB , D_TOTAL_URKEI  DESC , SYOHN "
            Case 4
                '粗利
                mstrSort = "TENPO , SUB , D_TOTAL_SORI  DESC , SYOHN "
        End Select
    End Sub

    ''' <summary>
    ''' Builds gdtbMain for output: current-period aggregation into the D_ columns, prior-year
    ''' aggregation into the ZD_ columns, removal of rows without a product code, then a sorted
    ''' copy. It leaves the row count in mdecRec_Cnt.
    ''' </summary>
    Private Sub subプリント実行処理()
        Dim lngStart As Long
        Dim lngEnd As Long
        Dim datSyokiDay As Date
        Dim datThisDay As Date
        Dim datEndDate As Date

        Dim drv As DataRowView

        Dim tblTempPrint As DataTable
        Dim dtvPrint As DataView

        lngStart = 0
        lngEnd = 0

        Call subｿｰﾄ順設定()

        With ModMT2142_Main.gFrmプリント範囲

            ' Progress is shown as steps 1 to 5 out of 5.
            .CntFP.mcntFPintPbar(0) = 5
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            With ModMT2142_Main.gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    ModMT2142_Main.gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 'プリント中
                End If
                ModMT2142_Main.gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

            ' The store ticks are captured once here, and subRowData_Syori reads them for every
            ' row.
            ModMT2142_Main.gblnItemTenpo = ModMT2142_Main.gFrmプリント範囲.chk1_1.Checked
            ModMT2142_Main.gblnAllTenpo = ModMT2142_Main.gFrmプリント範囲.chk1_2.Checked

            ' Rows from a previous key press are removed; the columns stay.
            ModMT2142_Main.gdtbMain.Clear()

            '日付管理クラス設定
            ModMT2142_Main.gobj日付管理.mint週開始 = ModMT2142_Main.gintIni週開始曜日
            ModMT2142_Main.gobj日付管理.mint期首 = ModMT2142_Main.gint期首
            ModMT2142_Main.gobj日付管理.mint締日 = ModMT2142_Main.gint締日

            '基準日付指定
            ModMT2142_Main.gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
            ' Start and end are both set to the single base date, whose yyyy/MM/dd text loses its
            ' slashes to become the 8-digit yyyyMMdd number; the week, month, quarter and year
            ' bounds read in the Select below come from this object after the two calls.
            ModMT2142_Main.gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")

            '日付クラスから期間範囲を取得
            ModMT2142_Main.gobj日付管理.Fnc日付範囲取得()
            '日付クラスから会計年月の範囲を取得
            ModMT2142_Main.gobj日付管理.Fnc年月範囲取得()

            ' The count is reset here and increased by each aggregation run.
            mdecRec_Cnt = 0

            '日次・週・月次・４半期・年次・期間
            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)

            '前年比較に伴い、日付を整理しなおし
            ModMT2142_Main.gobj日付管理.mint週開始 = ModMT2142_Main.gintIni週開始曜日
            ModMT2142_Main.gobj日付管理.mint期首 = ModMT2142_Main.gint期首
            ModMT2142_Main.gobj日付管理.mint締日 = ModMT2142_Main.gint締日

            '基準日付指定
            ModMT2142_Main.gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
            ModMT2142_Main.gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")

            '日付クラスから期間範囲を取得
            ModMT2142_Main.gobj日付管理.Fnc日付範囲取得()
            '日付クラスから会計年月の範囲を取得
            ModMT2142_Main.gobj日付管理.Fnc年月範囲取得()

            ' Period bounds: 1 uses the base date alone, 6 the From and To boxes, and 2 to 5 the
            ' week, month, quarter or year bounds from gobj日付管理.
            Select Case ModMT2142_Main.gintRbnFlag2
                Case 1
                    lngStart = Replace(ModMT2142_Main.gFrmプリント範囲.txt日付From.Text, "/", "")
                    lngEnd = Replace(ModMT2142_Main.gFrmプリント範囲.txt日付From.Text, "/", "")
                Case 2
                    lngStart = ModMT2142_Main.gobj日付管理.mintStart週日付
                    lngEnd = ModMT2142_Main.gobj日付管理.mintEnd週日付
                Case 3
                    lngStart = ModMT2142_Main.gobj日付管理.mintStart月日付
                    lngEnd = ModMT2142_Main.gobj日付管理.mintEnd月日付
                Case 4
                    lngStart = ModMT2142_Main.gobj日付管理.mintStart４半日付
                    lngEnd = ModMT2142_Main.gobj日付管理.mintEnd４半日付
                Case 5
                    lngStart = ModMT2142_Main.gobj日付管理.mintStart年日付
                    lngEnd = ModMT2142_Main.gobj日付管理.mintEnd年日付
                Case 6
                    lngStart = Replace(ModMT2142_Main.gFrmプリント範囲.txt日付From.Text, "/", "")
                    lngEnd = Replace(ModMT2142_Main.gFrmプリント範囲.txt日付To.Text, "/", "")
            End Select

            '集計明細
            With ModMT2142_Main.gFrmプリント範囲
                ' Parameters are built first, then the date range is set, then the aggregation
                ' runs modally.
                Call sub集計明細_共通項目作成()

                With ModMT2142_Main.gFrm集計明細
                    .gPara基本(1).lngFrom = lngStart
                    .gPara基本(1).lngTo = lngEnd
                    .ShowDialog()

                    ' Each run's result row count is added to mdecRec_Cnt.
                    mdecRec_Cnt += .gudtOutTable_1.Rows.Count

                End With

                ' Current-period amounts go to the D_ columns before gudtOutTable_1 is refilled by
                ' the prior-year run.
                Call Me.subdtbData_To_dtbMain_Syori(1)

                '前年データの作成
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)

                ' The prior year is the base date moved back one year; AddYears turns a leap day
                ' into the 28th of that month.
                datThisDay = CDate(.txt日付From.Text)
                '1年前日付
                datSyokiDay = datThisDay.AddYears(-1)
                datThisDay = CDate(.txt日付From.Text)
                '1年前日付
                datEndDate = datThisDay.AddYears(-1)

                '日付クラスのプロパティに日付設定
                ModMT2142_Main.gobj日付管理.mintStartDate = Replace(datSyokiDay, "/", "")
                ' The Date is turned into text with the current culture before the slashes are
                ' removed, so this relies on a yyyy/MM/dd short-date format to yield yyyyMMdd.
                ModMT2142_Main.gobj日付管理.mintEndDate = Replace(datEndDate, "/", "")

                '日付クラスから期間範囲を取得
                ModMT2142_Main.gobj日付管理.Fnc日付範囲取得()
                '日付クラスから会計年月の範囲を取得
                ModMT2142_Main.gobj日付管理.Fnc年月範囲取得()

                Select Case ModMT2142_Main.gintRbnFlag2
                    Case 1
                        ' For a single day the prior-year bounds are the shifted dates read back
                        ' from gobj日付管理.
                        lngStart = ModMT2142_Main.gobj日付管理.mintStartDate
                        lngEnd = ModMT2142_Main.gobj日付管理.mintEndDate
                    Case 2
                        lngStart = ModMT2142_Main.gobj日付管理.mintStart週日付
                        lngEnd = ModMT2142_Main.gobj日付管理.mintEnd週日付
                    Case 3
                        lngStart = ModMT2142_Main.gobj日付管理.mintStart月日付
                        lngEnd = ModMT2142_Main.gobj日付管理.mintEnd月日付
                    Case 4
                        lngStart = ModMT2142_Main.gobj日付管理.mintStart４半日付
                        lngEnd = ModMT2142_Main.gobj日付管理.mintEnd４半日付
                    Case 5
                        lngStart = ModMT2142_Main.gobj日付管理.mintStart年日付
                        lngEnd = ModMT2142_Main.gobj日付管理.mintEnd年日付
                    Case 6
                        ' For a free period both ends are shifted back one year separately.
                        datThisDay = CDate(.txt日付From.Text)
                        '1年前日付
                        datSyokiDay = datThisDay.AddYears(-1)
                        datThisDay = CDate(.txt日付To.Text)
                        '1年前日付
                        datEndDate = datThisDay.AddYears(-1)

                        lngStart = CInt(Replace(datSyokiDay, "/", ""))
                        lngEnd = CInt(Replace(datEndDate, "/", ""))
                End Select
                ' The parameters are rebuilt for the second run, and the prior-year range then
                ' replaces the date bounds.
                Call sub集計明細_共通項目作成()
                With ModMT2142_Main.gFrm集計明細
                    .gPara基本(1).lngFrom = lngStart
                    .gPara基本(1).lngTo = lngEnd
                    .ShowDialog()

                    mdecRec_Cnt += .gudtOutTable_1.Rows.Count

                End With

                ' Prior-year amounts go to the ZD_ columns; a key with sales only a year earlier
                ' gets a new row whose D_ columns stay 0.
                Call Me.subdtbData_To_dtbMain_Syori(2)

            End With

            ' Step 4: filter the rows, then sort them.
            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            '印刷対象データ抽出
            Call Me.sub印刷対象ﾃﾞｰﾀ抽出()

            '並びデータの作成
            dtvPrint = ModMT2142_Main.gdtbMain.DefaultView
            '印刷用作業テーブルに移し変える
            tblTempPrint = ModMT2142_Main.gdtbMain.Clone
            ' The sort is set on the default view and each row is imported in view order, so the
            ' new table physically holds the sorted order that the CSV loop follows; Clone copies
            ' the schema and primary key but no rows.
            dtvPrint.Sort = Me.mstrSort 'ｿｰﾄ順設定

            For Each drv In dtvPrint
                tblTempPrint.ImportRow(drv.Row)
            Next

            ' The old table is emptied and the module global now points at the sorted copy, so any
            ' reference kept to the old table sees no rows.
            ModMT2142_Main.gdtbMain.Clear()

            ' 印刷ソート用テーブルと印刷用テーブルの入れ替え
            ModMT2142_Main.gdtbMain = tblTempPrint

            .CntFP.mcntFPintPbar(1) = 5
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' The final count is the number of sorted rows, replacing the run totals summed above.
            mdecRec_Cnt = ModMT2142_Main.gdtbMain.Rows.Count()

            ' With no rows message 15 is shown, focus goes to the store From box if it is enabled,
            ' otherwise to the date From box, and the progress bar is reset.
            If mdecRec_Cnt = 0 Then

                With ModMT2142_Main.gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)

            End If

        End With

    End Sub

    ''' <summary>
    ''' Keeps only rows with a product code above 0 by importing them into a clone, then swaps that
    ''' clone in as gdtbMain and updates mdecRec_Cnt.
    ''' </summary>
    Private Sub sub印刷対象ﾃﾞｰﾀ抽出()
        Dim tblTempPrint As DataTable
        Dim dtrPrintRowTemp As DataRow
        Dim intPrtRec As Integer

        '印刷用作業テーブルに移し変える
        tblTempPrint = ModMT2142_Main.gdtbMain.Clone

        '抽出データ分のレコード数ループ
        For intPrtRec = 0 To ModMT2142_Main.gdtbMain.Rows.Count - 1
            '終了条件 
            If ModMT2142_Main.gdtbMain.Rows.Count - 1 < intPrtRec Then
                Exit For
            End If
            dtrPrintRowTemp = ModMT2142_Main.gdtbMain.Rows(intPrtRec)

            ' A product code of 0, the column default, or below is dropped from the output.
            If CLng(dtrPrintRowTemp("SYOHN")) > 0 Then
                'テーブルに移し変える
                tblTempPrint.ImportRow(dtrPrintRowTemp)
            End If
        Next

        ModMT2142_Main.gdtbMain.Clear()

        ' 印刷ソート用テーブルと印刷用テーブルの入れ替え
        ModMT2142_Main.gdtbMain = tblTempPrint


        ' The count after filtering; subプリント実行処理 sets it again after sorting.
        mdecRec_Cnt = ModMT2142_Main.gdtbMain.Rows.Count()

    End Sub

    ''' <summary>
    ''' Each public field becomes an XML element of the same name and holds one comma-separated
    ''' definition line. An element absent from an older file leaves its field Nothing, Split then
    ''' yields a single empty field, and indexing from 1 throws into the Catch in subXml_画面定義_Read.
    ''' A new field therefore needs a default in subXML_NoFile and a parse step in subXml_to_項目Data.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure

End Class
