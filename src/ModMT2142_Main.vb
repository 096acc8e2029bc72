''' <summary>
''' Globals shared by the start form, the report and the sub forms: the settings copies, the
''' master objects, the sub forms, the screen definition arrays and the name look-ups.
''' </summary>
Module ModMT2142_Main

#Region "設定値"
    ''' <summary>
    ''' Company code that every master look-up below puts into its key.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    ''' <summary>
    ''' 99999 means no fixed store; any other value locks the store From box on the print-range form
    ''' to that store.
    ''' </summary>
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer
#End Region

#Region "共通変数"
    ''' <summary>
    ''' The printer dialog joins this to the definition file name with no separator between them.
    ''' </summary>
    Public gstrAPL_PATH As String
    Public gstrVER As String
    Public gstrPGMID As String = "MT2142"
    Public gHeaderTitle As String
    ''' <summary>
    ''' The printer in use: the settings dialog starts from it and stores the new choice here.
    ''' </summary>
    Public gstrPrinterNm As String
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbnFlag3 As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    ''' <summary>1 preview, 2 print, 3 PDF: read by mFrmRptPrint.</summary>
    Public gintPrintType As Integer
    Public gintSENMON As Integer
    Public gintColor_Select As Integer
    Public gintSize_Select As Integer
    Public gintSyohnTenpoLock As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    ''' <summary>
    ''' An eight-digit yyyymmdd integer; the print-range form splits it into its year-month and date
    ''' boxes.
    ''' </summary>
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean

    'ファンクションキー色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "オブジェクト"
    ''' <summary>
    ''' The forms declare their own fields named mcnnMate and gobjCommDB; in this module the names
    ''' mean these instances.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public mcnnMate As New NpgsqlConnection

    ''' <summary>
    ''' Master objects whose record 0 serves as both the query key and the result in the look-ups
    ''' below.
    ''' </summary>
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjDbnri As New clsDBNRI.mclsDBNRI
    Public gobjBunri As New clsBUNRI.mclsBUNRI
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjKmf As New clsKMF.mclsKMF
    Public gobjClass As New clsCLASS.mclsCLASS
    Public gobjEigyo As New clsEIGYO.mclsEIGYO
    Public gobjSNAME As New clsSNAME.mclsSNAME
    Public gobjRegmf As New clsREGMF.mclsREGMF
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobj日付管理 As New cls日付管理

    ''' <summary>
    ''' The sub forms are created once with the module, so each showing reuses the same instance and
    ''' its fields.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細.Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲
    ''' <summary>The key panel the report drives; mFrmRptPrint sets it before the run.</summary>
    Public gcntFP As cntFP

    ''' <summary>Rows of the report and the CSV, built by subプリント実行処理.</summary>
    Public gdtbMain As New DataTable
    ''' <summary>Product detail texts already looked up, keyed by store and product.</summary>
    Public gdtbSyohn_Sub As New DataTable
#End Region

#Region "画面定義"
    ''' <summary>
    ''' One range item of the print-range form. mintFlag 1 shows it and mintToTxtFlag 1 adds the To
    ''' box. mintNnsMaxByte sets its length and width, mintIndex its tab order, and mstrMemo1 its
    ''' guidance line.
    ''' </summary>
    Public Structure 項目Data
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        ''' <summary>
        ''' Initial values as numbers; Load replaces those of items 2 and 3 with the start date.
        ''' </summary>
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    ''' <summary>
    ''' One group box of check boxes or radio buttons: caption, place, size, then up to six
    ''' choices with use flag, position, caption and the initial tick.
    ''' </summary>
    Public Structure チェック項目Data
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        Dim mblnchkNm1Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mstrchkNm1 As String
        Dim mblnchkNm2Flag As Boolean
        Dim mintchkNm2_X As Integer
        Dim mintchkNm2_Y As Integer
        Dim mstrchkNm2 As String
        Dim mblnchkNm3Flag As Boolean
        Dim mintchkNm3_X As Integer
        Dim mintchkNm3_Y As Integer
        Dim mstrchkNm3 As String
        Dim mblnchkNm4Flag As Boolean
        Dim mintchkNm4_X As Integer
        Dim mintchkNm4_Y As Integer
        Dim mstrchkNm4 As String
        Dim mblnchkNm5Flag As Boolean
        Dim mintchkNm5_X As Integer
        Dim mintchkNm5_Y As Integer
        Dim mstrchkNm5 As String
        Dim mblnchkNm6Flag As Boolean
        Dim mintchkNm6_X As Integer
        Dim mintchkNm6_Y As Integer
        Dim mstrchkNm6 As String
        Dim mstrchkNm7 As String
        Dim mstrchkNm8 As String
        ''' <summary>
        ''' Initial ticks; when more than one choice of a radio group is True, the last one set ends
        ''' ticked.
        ''' </summary>
        Dim mblnchkNm1_Chk As Boolean
        Dim mblnchkNm2_Chk As Boolean
        Dim mblnchkNm3_Chk As Boolean
        Dim mblnchkNm4_Chk As Boolean
        Dim mblnchkNm5_Chk As Boolean
        Dim mblnchkNm6_Chk As Boolean
    End Structure

    Public Structure 帳票ヘッダー項目Data
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

    Public Structure CommandData
        Dim mstrCommand As String
    End Structure

    ''' <summary>One query row as subRowData_Syori files it into gdtbMain.</summary>
    Public Structure ItemData
        Dim intTENPO As Integer
        Dim intSub As Integer
        Dim lngSyohn As Long
        Dim decKosu As Decimal
        Dim decUrkei As Decimal
        Dim decSori As Decimal
        Dim decKosu_S As Decimal
        Dim decUrkei_S As Decimal
        Dim decSori_S As Decimal
        Dim decTotal_Kosu As Decimal
        Dim decTotal_Urkei As Decimal
        Dim decTotal_Sori As Decimal
    End Structure

    ''' <summary>
    ''' Sized 0 to 23 to match the print-range form's item numbers 1 to 23.
    ''' </summary>
    Public gudt項目Data(23) As 項目Data
    ''' <summary>
    ''' The print-range form reads check-box definition 1 and radio definitions 1 to 3.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As チェック項目Data
    Public gudtラジオボックス項目Data(3) As チェック項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
    Public gudtCommandData(5) As CommandData
    Public gItemData As ItemData
#End Region

#Region "名称取得"
    ''' <summary>
    ''' Record 0 is keyed, fetched and read. A failed fetch gives "". Each call overwrites record 0
    ''' of the shared master, so read the name before the next look-up.
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal intTenpo As Integer) As String
        gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
        gobjTenpo.mudtTENPO(0).mintTENPO = intTenpo
        If gobjTenpo.fnc店舗_get() = False Then Return ""
        Return gobjTenpo.mudtTENPO(0).mstrNAME
    End Function

    ''' <summary>
    ''' Same pattern on the 分類 master, keyed by company and code.
    ''' </summary>
    Public Function gFnc分類名称取得(ByVal intBunri As Integer) As String
        gobjBunri.mudtBUNRI(0).mintKAISYA = gintIni会社
        gobjBunri.mudtBUNRI(0).mintBUNRI = intBunri
        If gobjBunri.fnc分類_get() = False Then Return ""
        Return gobjBunri.mudtBUNRI(0).mstrNAME
    End Function

    Public Function gFnc部門名称取得(ByVal intBumon As Integer) As String
        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        gobjBumon.mudtBUMON(0).mintBUMON = intBumon
        If gobjBumon.fnc部門_get() = False Then Return ""
        Return gobjBumon.mudtBUMON(0).mstrNAME
    End Function

    Public Function gFncﾒｰｶｰ名称取得(ByVal intMaker As Integer) As String
        gobjMaker.mudtMAKER(0).mintKAISYA = gintIni会社
        gobjMaker.mudtMAKER(0).mintMAKER = intMaker
        If gobjMaker.fncメーカー_get() = False Then Return ""
        Return gobjMaker.mudtMAKER(0).mstrNAME
    End Function

    Public Function gFncｸﾗｽ名称取得(ByVal intClass As Integer) As String
        gobjClass.mudtCLASS(0).mintKAISYA = gintIni会社
        gobjClass.mudtCLASS(0).mintCLASS = intClass
        If gobjClass.fncクラス_get() = False Then Return ""
        Return gobjClass.mudtCLASS(0).mstrNAME
    End Function

    ''' <summary>
    ''' Uses the product search, so an unknown product gives "" and a found one stays in gobjSyohn's
    ''' record 0.
    ''' </summary>
    Public Function gFnc商品名称取得(ByVal intTenpo As Integer, ByVal lngSyohn As Long) As String
        If Fnc商品検索(intTenpo, lngSyohn) = False Then Return ""
        Return gobjSyohn.mudtSYOHN(0).mstrNAME
    End Function

    ''' <summary>
    ''' Looks the product up in gobjSyohn, which keeps the row for FncMAKER_GET and the others.
    ''' The store-total row 99999 is looked up as store 0.
    ''' </summary>
    Private Function Fnc商品検索(ByVal intTenpo As Integer, ByVal lngSyohn As Long) As Boolean
        If intTenpo = 99999 Then
            intTenpo = 0
        End If
        ' Unlike the other masters, whose record 0 is only re-keyed, the product record is cleared
        ' before each search.
        gobjSyohn.sub商品_Clear_All()
        gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
        gobjSyohn.mudtSYOHN(0).mintTENPO = intTenpo
        gobjSyohn.mudtSYOHN(0).mlngCD = lngSyohn
        Return gobjSyohn.fnc商品_get()
    End Function

    'ブランド（メーカー）名称
    Public Function FncMAKER_GET() As String
        Return gFncﾒｰｶｰ名称取得(gobjSyohn.mudtSYOHN(0).mintMAKER)
    End Function

    '品番
    Public Function FncHINBAN_GET() As String
        Return gobjSyohn.mudtSYOHN(0).mstrHINBAN
    End Function

    'カラー名称（その他名称 MAIN 1）
    Public Function FncCOLOR_GET() As String
        ' Colour and size names come from the other-names master, with main code 1 or 2 and the
        ' product's number as the sub code.
        Return FncSNAME_GET(1, gobjSyohn.mudtSYOHN(0).mintCOLONO)
    End Function

    'サイズ名称（その他名称 MAIN 2）
    Public Function FncSIZE_GET() As String
        Return FncSNAME_GET(2, gobjSyohn.mudtSYOHN(0).mintSIZENO)
    End Function

    ''' <summary>
    ''' Returns "" when no name is found, so a missing colour or size still keeps its place in the
    ''' joined text.
    ''' </summary>
    Private Function FncSNAME_GET(ByVal intMain As Integer, ByVal lngSub As Long) As String
        gobjSNAME.mudtSNAME(0).mintKAISYA = gintIni会社
        gobjSNAME.mudtSNAME(0).mintMAIN = intMain
        gobjSNAME.mudtSNAME(0).mlngSUB = lngSub
        If gobjSNAME.fncその他名_get() = False Then Return ""
        Return gobjSNAME.mudtSNAME(0).mstrNAME
    End Function

    ''' <summary>
    ''' Maker name, 品番, colour name and size name joined by single spaces for the report's
    ''' 専門店 line; "" when the product is not found. Each store and product is looked up once
    ''' and kept in gdtbSyohn_Sub.
    ''' </summary>
    Public Function FncHINCOSI_GET(ByVal intTenpo As Integer, ByVal lngSyohn As Long) As String
        Dim drwFind As DataRow
        Dim strName As String

        ' Rows.Find needs a primary key of store then product on gdtbSyohn_Sub. The key holds the
        ' store as passed, before 99999 becomes 0, so 99999 and 0 are cached apart.
        drwFind = gdtbSyohn_Sub.Rows.Find(New Object() {intTenpo, lngSyohn})
        If drwFind IsNot Nothing Then
            ' A cached "" is returned too, so an unknown product is searched only once per store.
            Return drwFind("NAME")
        End If

        strName = ""
        If Fnc商品検索(intTenpo, lngSyohn) = True Then
            ' For example, maker A, 品番 X1, colour RED and size M give "A X1 RED M"; a missing part
            ' leaves a double space.
            strName = FncMAKER_GET() & " " & FncHINBAN_GET() & " " & FncCOLOR_GET() & " " & FncSIZE_GET()
        End If

        ' The result is cached even when the product was not found, so repeated rows never search
        ' again.
        drwFind = gdtbSyohn_Sub.NewRow
        drwFind("TENPO") = intTenpo
        drwFind("SYOHN") = lngSyohn
        drwFind("NAME") = strName
        gdtbSyohn_Sub.Rows.Add(drwFind)
        Return strName
    End Function
#End Region

End Module
