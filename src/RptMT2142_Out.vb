' Prints one line per gdtbMain row, grouped by store and by a selectable sub key. Each line shows
' standard, bargain and total quantity, sales (URKEI) and gross profit (SORI), with year-over-year
' and margin percentages; the sub-group and store footers show the same ratios. The constructor
' loads the layout and binds sections and controls by position. DataInitialize then fills the
' search-condition and header labels, registers the unbound fields and sets the print headings.
' FetchData reads gdtbMain one row per call, and the Format handlers stripe rows, hide all-zero
' rows and sub footers, work out footer ratios from footer text, and print weather in daily store
' headers. The handlers share state through the counters, the decimal scratch values and
' mRow_Main.
Option Explicit On 

Imports Frm集計明細

''' <summary>
''' The report engine drives this class. DataInitialize runs once, FetchData runs once per record,
''' and the section Format events run as each section lays out. The class depends on module-level
''' globals such as gdtbMain, the flag integers and gFrmプリント範囲, which must be filled before it is
''' constructed and run.
''' </summary>
Public Class RptMT2142_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region "変数定義"
    ''' <summary>
    ''' Zero-based index of the next gdtbMain row to hand to the engine. Only FetchData advances it,
    ''' and nothing in this class resets it, so one instance walks the table once.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Drives the alternating row colour in Detail_Format. The initial 1 does not matter because
    ''' DataInitialize sets it to 0 before any detail row is formatted.
    ''' </summary>
    Dim mintDetailCnt As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' Captured by the field initializer, which runs inside the constructor. gdtbMain must
    ''' therefore already hold its final rows when the report is created: rows added later are never
    ''' fetched, and a Nothing table makes construction fail.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer
    Dim mbln1LinePrint As Boolean   'H16.05.17 add

    ''' <summary>
    ''' Scratch totals shared by two handlers. FetchData loads a row's D_TOTAL_* values into them,
    ''' and GrpFSUB_Format overwrites them with the sub-footer totals. Each handler reassigns all
    ''' three before reading them, so no value carries over between sections.
    ''' </summary>
    Dim decKOSU As Decimal      'H16.06.30 
    Dim decURKEI As Decimal     'H16.06.30
    Dim decSORI As Decimal      'H16.06.30
    ''' <summary>
    ''' The row FetchData is working on. Subアイテム_DataSet reads it without a parameter, so FetchData
    ''' must assign it before calling that routine.
    ''' </summary>
    Dim mRow_Main As DataRow          'H16.06.30
#End Region

    ''' <summary>
    ''' The layout must be loaded and the section fields bound here, before the engine raises any
    ''' event. Otherwise the WithEvents section fields would still be Nothing and their Format
    ''' handlers would never be attached.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to them. They start as Nothing and
    ''' get their real sections only when InitializeReport assigns them from the loaded layout.
    ''' </summary>
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHSUB As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFSUB As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    ''' <summary>
    ''' Plain references to controls inside the loaded layout. None of them is created in code, and
    ''' InitializeReport fills each one from its section's Controls collection by position.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private Line11 As DataDynamics.ActiveReports.Line
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private Line10 As DataDynamics.ActiveReports.Line
    Private lblTENKI As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private txtSTANDARD_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtSYOHN_CD As DataDynamics.ActiveReports.TextBox
    Private txtSYOHN_NM As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_KEY As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtBARGAIN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtSTANDARD_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtBARGAIN_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtSTANDARD_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtBARGAIN_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtSTANDARD_ARA As DataDynamics.ActiveReports.TextBox
    Private txtBARGAIN_ARA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARA As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_KEY As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_KEY As DataDynamics.ActiveReports.TextBox
    Private txtCLASS_KEY As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private lblHinCoSi As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_CD As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_NM As DataDynamics.ActiveReports.TextBox
    Private txtFGroup As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_STANDARD_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_BARGAIN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_STANDARD_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_BARGAIN_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_STANDARD_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_TOTAL_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_BARGAIN_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_TOTAL_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_ZENNEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_ZENNEN_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_STANDARD_ARA As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_BARGAIN_ARA As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_TOTAL_ARA As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_ZENNEN_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private Line14 As DataDynamics.ActiveReports.Line
    Private txtMAKER_Z_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_Z_TOTAL_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_Z_TOTAL_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_STANDARD_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_BARGAIN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_STANDARD_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_BARGAIN_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_STANDARD_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TOTAL_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_BARGAIN_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TOTAL_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_ZENNEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_ZENNEN_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_STANDARD_ARA As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_BARGAIN_ARA As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TOTAL_ARA As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_ZENNEN_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_Z_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_Z_TOTAL_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_Z_TOTAL_ARA_KIN As DataDynamics.ActiveReports.TextBox
    Private Line15 As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' Loads the embedded layout resource named "MT2142.RptMT2142_Out.rpx" and binds every field to
    ''' its section or control. The resource name must match the assembly's embedded resource path,
    ''' or loading fails before any binding happens.
    ''' </summary>
    Public Sub InitializeReport()
        Me.LoadLayout(Me.GetType, "MT2142.RptMT2142_Out.rpx")

        ' Sections are looked up by the names given in the layout file. Renaming a section in the
        ' designer breaks these lines and leaves the matching WithEvents handler unattached.
        Me.PageHeader = Me.Sections("PageHeader")
        Me.GrpHTENPO = Me.Sections("GrpHTENPO")
        Me.GrpHSUB = Me.Sections("GrpHSUB")
        Me.Detail = Me.Sections("Detail")
        Me.GrpFSUB = Me.Sections("GrpFSUB")
        Me.GrpFTENPO = Me.Sections("GrpFTENPO")
        Me.PageFooter = Me.Sections("PageFooter")
        ' Controls are bound by their index within each section, not by name. Adding, removing or
        ' reordering controls in the layout shifts the indices, so a field would then point at the
        ' wrong control, or fail the implicit cast if the control type differs.
        Me.txtHead = Me.PageHeader.Controls(0)
        Me.Label1 = Me.PageHeader.Controls(1)
        Me.Label3 = Me.PageHeader.Controls(2)
        Me.Label4 = Me.PageHeader.Controls(3)
        Me.txtPGMID = Me.PageHeader.Controls(4)
        Me.txtVer = Me.PageHeader.Controls(5)
        Me.txtSEQ = Me.PageHeader.Controls(6)
        Me.lblDATE = Me.PageHeader.Controls(7)
        Me.txtPage = Me.PageHeader.Controls(8)
        Me.txtTotalPage = Me.PageHeader.Controls(9)
        Me.Label5 = Me.PageHeader.Controls(10)
        Me.Label6 = Me.PageHeader.Controls(11)
        ' The store group header holds the column headings lblH1 to lblH17, the store code and
        ' name labels, ten condition slots (each with name, From, Kara and To labels), three
        ' option labels lbl11 to lbl13 and the weather label, at indices 0 to 67.
        Me.lblH5 = Me.GrpHTENPO.Controls(0)
        Me.lblH1 = Me.GrpHTENPO.Controls(1)
        Me.lblH2 = Me.GrpHTENPO.Controls(2)
        Me.lblH3 = Me.GrpHTENPO.Controls(3)
        Me.lblH14 = Me.GrpHTENPO.Controls(4)
        Me.lblH13 = Me.GrpHTENPO.Controls(5)
        Me.lblH12 = Me.GrpHTENPO.Controls(6)
        Me.lblH11 = Me.GrpHTENPO.Controls(7)
        Me.lblH10 = Me.GrpHTENPO.Controls(8)
        Me.lblH9 = Me.GrpHTENPO.Controls(9)
        Me.lblH8 = Me.GrpHTENPO.Controls(10)
        Me.lblH7 = Me.GrpHTENPO.Controls(11)
        Me.lblH6 = Me.GrpHTENPO.Controls(12)
        Me.lblH4 = Me.GrpHTENPO.Controls(13)
        Me.lblH15 = Me.GrpHTENPO.Controls(14)
        Me.lblH16 = Me.GrpHTENPO.Controls(15)
        Me.lblH17 = Me.GrpHTENPO.Controls(16)
        Me.Label19 = Me.GrpHTENPO.Controls(17)
        Me.lblH_TENPO_CD = Me.GrpHTENPO.Controls(18)
        Me.lblH_TENPO_NM = Me.GrpHTENPO.Controls(19)
        Me.lbl1 = Me.GrpHTENPO.Controls(20)
        Me.lbl2 = Me.GrpHTENPO.Controls(21)
        Me.lbl3 = Me.GrpHTENPO.Controls(22)
        Me.lbl4 = Me.GrpHTENPO.Controls(23)
        Me.lbl5 = Me.GrpHTENPO.Controls(24)
        Me.lbl6 = Me.GrpHTENPO.Controls(25)
        Me.lbl1Kara = Me.GrpHTENPO.Controls(26)
        Me.lbl2Kara = Me.GrpHTENPO.Controls(27)
        Me.lbl4Kara = Me.GrpHTENPO.Controls(28)
        Me.lbl3Kara = Me.GrpHTENPO.Controls(29)
        Me.lbl1From = Me.GrpHTENPO.Controls(30)
        Me.lbl1To = Me.GrpHTENPO.Controls(31)
        Me.lbl2From = Me.GrpHTENPO.Controls(32)
        Me.lbl2To = Me.GrpHTENPO.Controls(33)
        Me.lbl3From = Me.GrpHTENPO.Controls(34)
        Me.lbl4From = Me.GrpHTENPO.Controls(35)
        Me.lbl3To = Me.GrpHTENPO.Controls(36)
        Me.lbl4To = Me.GrpHTENPO.Controls(37)
        Me.lbl5Kara = Me.GrpHTENPO.Controls(38)
        Me.lbl6Kara = Me.GrpHTENPO.Controls(39)
        Me.lbl5From = Me.GrpHTENPO.Controls(40)
        Me.lbl6From = Me.GrpHTENPO.Controls(41)
        Me.lbl5To = Me.GrpHTENPO.Controls(42)
        Me.lbl6To = Me.GrpHTENPO.Controls(43)
        Me.lbl7 = Me.GrpHTENPO.Controls(44)
        Me.lbl8 = Me.GrpHTENPO.Controls(45)
        Me.lbl7Kara = Me.GrpHTENPO.Controls(46)
        Me.lbl8Kara = Me.GrpHTENPO.Controls(47)
        Me.lbl7From = Me.GrpHTENPO.Controls(48)
        Me.lbl8From = Me.GrpHTENPO.Controls(49)
        Me.lbl7To = Me.GrpHTENPO.Controls(50)
        Me.lbl8To = Me.GrpHTENPO.Controls(51)
        Me.lbl9 = Me.GrpHTENPO.Controls(52)
        Me.lbl10 = Me.GrpHTENPO.Controls(53)
        Me.lbl9Kara = Me.GrpHTENPO.Controls(54)
        Me.lbl9From = Me.GrpHTENPO.Controls(55)
        Me.lbl10From = Me.GrpHTENPO.Controls(56)
        Me.lbl9To = Me.GrpHTENPO.Controls(57)
        Me.lbl10To = Me.GrpHTENPO.Controls(58)
        Me.lbl10Kara = Me.GrpHTENPO.Controls(59)
        Me.LineHead = Me.GrpHTENPO.Controls(60)
        Me.lbl12 = Me.GrpHTENPO.Controls(61)
        Me.lbl11 = Me.GrpHTENPO.Controls(62)
        Me.Line11 = Me.GrpHTENPO.Controls(63)
        Me.lbl13 = Me.GrpHTENPO.Controls(64)
        Me.Line10 = Me.GrpHTENPO.Controls(65)
        Me.lblTENKI = Me.GrpHTENPO.Controls(66)
        Me.Line = Me.GrpHTENPO.Controls(67)
        ' The detail section's text boxes show one product row. Their DataField bindings come from
        ' the layout, and their values come from the Fields that FetchData and Subアイテム_DataSet
        ' set.
        Me.txtSTANDARD_KOSU = Me.Detail.Controls(0)
        Me.txtSYOHN_CD = Me.Detail.Controls(1)
        Me.txtSYOHN_NM = Me.Detail.Controls(2)
        Me.txtBUNRI_KEY = Me.Detail.Controls(3)
        Me.txtTENPO_KEY = Me.Detail.Controls(4)
        Me.txtBARGAIN_KOSU = Me.Detail.Controls(5)
        Me.txtTOTAL_KOSU = Me.Detail.Controls(6)
        Me.txtSTANDARD_URKEI = Me.Detail.Controls(7)
        Me.txtBARGAIN_URKEI = Me.Detail.Controls(8)
        Me.txtSTANDARD_ARA_KIN = Me.Detail.Controls(9)
        Me.txtTOTAL_URKEI = Me.Detail.Controls(10)
        Me.txtBARGAIN_ARA_KIN = Me.Detail.Controls(11)
        Me.txtTOTAL_ARA_KIN = Me.Detail.Controls(12)
        Me.txtZENNEN_KOSU = Me.Detail.Controls(13)
        Me.txtZENNEN_URKEI = Me.Detail.Controls(14)
        Me.txtSTANDARD_ARA = Me.Detail.Controls(15)
        Me.txtBARGAIN_ARA = Me.Detail.Controls(16)
        Me.txtTOTAL_ARA = Me.Detail.Controls(17)
        Me.txtZENNEN_ARA_KIN = Me.Detail.Controls(18)
        Me.txtBUMON_KEY = Me.Detail.Controls(19)
        Me.txtMAKER_KEY = Me.Detail.Controls(20)
        Me.txtCLASS_KEY = Me.Detail.Controls(21)
        Me.TextBox2 = Me.Detail.Controls(22)
        Me.TextBox3 = Me.Detail.Controls(23)
        Me.TextBox = Me.Detail.Controls(24)
        Me.lblHinCoSi = Me.Detail.Controls(25)
        ' The sub-group footer controls hold the totals that GrpFSUB_Format tests for zero, plus
        ' the ratio boxes that Subグループ_DataSet writes text into directly.
        Me.txtMAKER_CD = Me.GrpFSUB.Controls(0)
        Me.txtMAKER_NM = Me.GrpFSUB.Controls(1)
        Me.txtFGroup = Me.GrpFSUB.Controls(2)
        Me.txtMAKER_STANDARD_KOSU = Me.GrpFSUB.Controls(3)
        Me.txtMAKER_BARGAIN_KOSU = Me.GrpFSUB.Controls(4)
        Me.txtMAKER_TOTAL_KOSU = Me.GrpFSUB.Controls(5)
        Me.txtMAKER_STANDARD_URKEI = Me.GrpFSUB.Controls(6)
        Me.txtMAKER_BARGAIN_URKEI = Me.GrpFSUB.Controls(7)
        Me.txtMAKER_STANDARD_ARA_KIN = Me.GrpFSUB.Controls(8)
        Me.txtMAKER_TOTAL_URKEI = Me.GrpFSUB.Controls(9)
        Me.txtMAKER_BARGAIN_ARA_KIN = Me.GrpFSUB.Controls(10)
        Me.txtMAKER_TOTAL_ARA_KIN = Me.GrpFSUB.Controls(11)
        Me.txtMAKER_ZENNEN_KOSU = Me.GrpFSUB.Controls(12)
        Me.txtMAKER_ZENNEN_URKEI = Me.GrpFSUB.Controls(13)
        Me.txtMAKER_STANDARD_ARA = Me.GrpFSUB.Controls(14)
        Me.txtMAKER_BARGAIN_ARA = Me.GrpFSUB.Controls(15)
        Me.txtMAKER_TOTAL_ARA = Me.GrpFSUB.Controls(16)
        Me.txtMAKER_ZENNEN_ARA_KIN = Me.GrpFSUB.Controls(17)
        Me.Line14 = Me.GrpFSUB.Controls(18)
        Me.txtMAKER_Z_TOTAL_KOSU = Me.GrpFSUB.Controls(19)
        Me.txtMAKER_Z_TOTAL_URKEI = Me.GrpFSUB.Controls(20)
        Me.txtMAKER_Z_TOTAL_ARA_KIN = Me.GrpFSUB.Controls(21)
        ' The store footer controls mirror the sub-group footer. Sub店舗_DataSet reads the totals
        ' here and writes the store-level ratio texts.
        Me.txtTENPO_CD = Me.GrpFTENPO.Controls(0)
        Me.txtTENPO_NM = Me.GrpFTENPO.Controls(1)
        Me.TextBox1 = Me.GrpFTENPO.Controls(2)
        Me.txtTENPO_STANDARD_KOSU = Me.GrpFTENPO.Controls(3)
        Me.txtTENPO_BARGAIN_KOSU = Me.GrpFTENPO.Controls(4)
        Me.txtTENPO_TOTAL_KOSU = Me.GrpFTENPO.Controls(5)
        Me.txtTENPO_STANDARD_URKEI = Me.GrpFTENPO.Controls(6)
        Me.txtTENPO_BARGAIN_URKEI = Me.GrpFTENPO.Controls(7)
        Me.txtTENPO_STANDARD_ARA_KIN = Me.GrpFTENPO.Controls(8)
        Me.txtTENPO_TOTAL_URKEI = Me.GrpFTENPO.Controls(9)
        Me.txtTENPO_BARGAIN_ARA_KIN = Me.GrpFTENPO.Controls(10)
        Me.txtTENPO_TOTAL_ARA_KIN = Me.GrpFTENPO.Controls(11)
        Me.txtTENPO_ZENNEN_KOSU = Me.GrpFTENPO.Controls(12)
        Me.txtTENPO_ZENNEN_URKEI = Me.GrpFTENPO.Controls(13)
        Me.txtTENPO_STANDARD_ARA = Me.GrpFTENPO.Controls(14)
        Me.txtTENPO_BARGAIN_ARA = Me.GrpFTENPO.Controls(15)
        Me.txtTENPO_TOTAL_ARA = Me.GrpFTENPO.Controls(16)
        Me.txtTENPO_ZENNEN_ARA_KIN = Me.GrpFTENPO.Controls(17)
        Me.txtTENPO_Z_TOTAL_KOSU = Me.GrpFTENPO.Controls(18)
        Me.txtTENPO_Z_TOTAL_URKEI = Me.GrpFTENPO.Controls(19)
        Me.txtTENPO_Z_TOTAL_ARA_KIN = Me.GrpFTENPO.Controls(20)
        Me.Line15 = Me.GrpFTENPO.Controls(21)
    End Sub

    ''' <summary>
    ''' Runs once before the first FetchData. It prepares the labels, registers every unbound field
    ''' that FetchData will fill, and resets the per-run counters. The fields must exist here,
    ''' because FetchData indexes Me.Fields by name and a missing name would fail.
    ''' </summary>
    Private Sub RptMT2142_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        '印刷Ｐも印刷されちゃうので・・
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        ' The search-condition and header labels are filled before any section is formatted, so
        ' the first store header already shows them.
        Call sub検索条件設定処理()
        '見出し設定
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")

        Me.Fields.Add("H_TENPO_CD")
        Me.Fields.Add("H_TENPO_NM")
        Me.Fields.Add("SUB_KEY")
        Me.Fields.Add("TENPO_KEY")
        Me.Fields.Add("SYOHN_CD")
        Me.Fields.Add("SYOHN_NM")
        Me.Fields.Add("STANDARD_KOSU")
        Me.Fields.Add("BARGAIN_KOSU")
        Me.Fields.Add("TOTAL_KOSU")
        Me.Fields.Add("Z_TOTAL_KOSU")
        Me.Fields.Add("ZENNEN_KOSU")
        Me.Fields.Add("STANDARD_URKEI")
        Me.Fields.Add("BARGAIN_URKEI")
        Me.Fields.Add("TOTAL_URKEI")
        Me.Fields.Add("Z_TOTAL_URKEI")
        Me.Fields.Add("ZENNEN_URKEI")
        Me.Fields.Add("STANDARD_ARA_KIN")
        Me.Fields.Add("STANDARD_ARA")
        Me.Fields.Add("BARGAIN_ARA_KIN")
        Me.Fields.Add("BARGAIN_ARA")
        Me.Fields.Add("TOTAL_ARA_KIN")
        Me.Fields.Add("Z_TOTAL_ARA_KIN")
        Me.Fields.Add("TOTAL_ARA")
        Me.Fields.Add("ZENNEN_ARA_KIN")
        Me.Fields.Add("SUB_CD")
        Me.Fields.Add("SUB_NM")
        Me.Fields.Add("TENPO_CD")
        Me.Fields.Add("TENPO_NM")
        Me.Fields.Add("HINCOSI")
        '----------------------------------------
        mintDetailCnt = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True
        '見出し項目にデータを割り当てる
        Me.Fields.Item("PGMID").Value = gstrPGMID
        Me.Fields.Item("VER").Value = gstrVER
        ' The sequence number is printed with no thousands separators. For example, 1234 prints as
        ' "1234" and 0 prints as "0", because the pattern ends in a single 0.
        Me.Fields.Item("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Me.Fields.Item("DATE").Value = Format(Now(), "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Element 0 receives the total row count, and FetchData later writes the number of rows
        ' processed so far into element 1 of the same array.
        gcntFP.mcntFPintPbar(0) = mintDetailMax
    End Sub

    ''' <summary>
    ''' Supplies one record per call from gdtbMain. It sets every field for that row and sets
    ''' eArgs.EOF to False. The engine keeps calling it until EOF is True, so the field values seen
    ''' by each section are those of the most recently fetched row.
    ''' </summary>
    Private Sub RptMT2142_Out_FetchData(ByVal sender As Object, _
       ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ' End of data is reached once mintI equals the row count. With an empty table
        ' mintDetailMax is 0, so the first call already ends the report. With 3 rows, indices 0, 1
        ' and 2 are served and the fourth call ends it.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        ' Rows are served in the table's current order. Any grouping by store and sub key only
        ' comes out right if gdtbMain is already ordered that way.
        mRow_Main = gdtbMain.Rows(mintI)

        'H15.08.27
        decKOSU = mRow_Main.Item("D_TOTAL_KOSU")
        decURKEI = mRow_Main.Item("D_TOTAL_URKEI")
        decSORI = mRow_Main.Item("D_TOTAL_SORI")

        ' The three totals are converted to Decimal, so a DBNull in any of them fails the
        ' conversion. A row whose total quantity, sales and gross profit are all zero is hidden.
        ' For example, 0, 0 and 5 still prints, and only 0, 0 and 0 is suppressed.
        If decKOSU = 0 And decURKEI = 0 And decSORI = 0 Then
            Detail.Visible = False
        Else
            Detail.Visible = True
        End If

        ' The title suffix follows gintRbnFlag2, from 1 for daily to 6 for a period. Any other
        ' value leaves TITLE unchanged, which on the first row means it was never set.
        Select Case gintRbnFlag2
            Case 1
                Me.Fields("TITLE").Value = gHeaderTitle & "（日次）"
            Case 2
                Me.Fields("TITLE").Value = gHeaderTitle & "（週）"
            Case 3
                Me.Fields("TITLE").Value = gHeaderTitle & "（月次）"
            Case 4
                Me.Fields("TITLE").Value = gHeaderTitle & "（4半期）"
            Case 5
                Me.Fields("TITLE").Value = gHeaderTitle & "（年次）"
            Case 6
                Me.Fields("TITLE").Value = gHeaderTitle & "（期間）"
        End Select

        ' The store and sub codes are formatted as plain digits without separators. For example,
        ' store 12 gives "12", so equal codes always produce equal key text.
        Me.Fields("TENPO_KEY").Value = Format(mRow_Main("TENPO"), "###0")
        '------------------

        Me.Fields("SUB_KEY").Value = Format(mRow_Main("SUB"), "###0")

        ' A store code of 99999 is the store-total row. It gets an empty code and the caption 店舗合計
        ' in both the header and footer fields. The empty header code also makes GrpHTenpo_Format
        ' skip the weather lookup.
        If CInt(mRow_Main("TENPO")) = 99999 Then
            Me.Fields("H_TENPO_CD").Value = ""
            Me.Fields("H_TENPO_NM").Value = "店舗合計"
            Me.Fields("TENPO_CD").Value = ""
            Me.Fields("TENPO_NM").Value = "店舗合計"
        Else
            Me.Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Me.Fields("H_TENPO_NM").Value = gFnc店舗名称取得(mRow_Main("TENPO"))
            Me.Fields("TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Me.Fields("TENPO_NM").Value = gFnc店舗名称取得(mRow_Main("TENPO"))
        End If

        '大･中･小分類区分により
        Select Case gintRbnFlag1
            ' The sub key's name lookup and the footer caption depend on gintRbnFlag1: 1 uses the
            ' classification name, 2 the department, 3 the maker and 4 the class. Any other value
            ' leaves SUB_CD, SUB_NM and the caption as they were from the previous row.
            Case 1
                Me.Fields("SUB_CD").Value = Format(mRow_Main("SUB"), "#0")
                Me.Fields("SUB_NM").Value = gFnc分類名称取得(mRow_Main("SUB"))
                ' txtFGroup lives in the sub-group footer and is set directly, not through a
                ' field. It is written while the row is fetched, so it already holds the caption
                ' when that footer formats.
                txtFGroup.Text = "分類計"
            Case 2
                Me.Fields("SUB_CD").Value = Format(mRow_Main("SUB"), "#0")
                Me.Fields("SUB_NM").Value = gFnc部門名称取得(mRow_Main("SUB"))
                txtFGroup.Text = "部門計"
            Case 3
                Me.Fields("SUB_CD").Value = Format(mRow_Main("SUB"), "#0")
                Me.Fields("SUB_NM").Value = gFncﾒｰｶｰ名称取得(mRow_Main("SUB"))
                txtFGroup.Text = "メーカー計"
            Case 4
                Me.Fields("SUB_CD").Value = Format(mRow_Main("SUB"), "#0")
                Me.Fields("SUB_NM").Value = gFncｸﾗｽ名称取得(mRow_Main("SUB"))
                txtFGroup.Text = "クラス計"
        End Select

        '明細の設定
        Me.Fields("SYOHN_CD").Value = Format(mRow_Main("SYOHN"), "############0")
        ' The product name lookup takes both store and product code, so the same product can
        ' resolve differently per store. The code pattern prints up to thirteen digits with no
        ' separators.
        Me.Fields("SYOHN_NM").Value = gFnc商品名称取得(mRow_Main("TENPO"), mRow_Main("SYOHN"))

        ' The HINCOSI value is looked up only when gintSENMON is 1. Otherwise the field is set to
        ' an empty string, so a value from the previous row never carries over.
        If gintSENMON = 1 Then
            Me.Fields("HINCOSI").Value = FncHINCOSI_GET(mRow_Main("TENPO"), mRow_Main("SYOHN"))
        Else
            Me.Fields("HINCOSI").Value = ""
        End If

        '明細データ割り当て
        Call Subアイテム_DataSet()

        '商品
        mintI = mintI + 1
        ' The index advances only after the row has been fully assigned. The count written to
        ' element 1 is therefore the number of rows completed, reaching mintDetailMax on the last
        ' row.
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

        ' Returning EOF False tells the engine that this call produced a record. It must be set on
        ' every path that filled fields.
        eArgs.EOF = False
    End Sub

    ''' <summary>
    ''' Runs as each detail row is laid out. It adds a bookmark entry for the row and alternates the
    ''' background colour using mintDetailCnt, which is shared with the store footer.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' The entry combines the store key, the store name from the group header label, and the
        ' product code and name. The backslash places the product entry under its store entry in
        ' the bookmark tree.
        Me.Detail.AddBookmark("(店舗：" & txtTENPO_KEY.Text & ")" & lblH_TENPO_NM.Text & "\(商品：" & txtSYOHN_CD.Text & ")" & txtSYOHN_NM.Text)

        ' Even counts get WhiteSmoke and odd counts get white. The store footer sets mintDetailCnt to 0, so
        ' each store starts on a WhiteSmoke row.
        If mintDetailCnt Mod 2 = 0 Then
            Detail.BackColor = System.Drawing.Color.WhiteSmoke
        Else
            Detail.BackColor = System.Drawing.Color.White
        End If
        ' Incrementing after choosing the colour means a count of 0 gives WhiteSmoke, 1 gives
        ' White, 2 gives WhiteSmoke, and so on within a store.
        mintDetailCnt = mintDetailCnt + 1
    End Sub

    ''' <summary>
    ''' Runs when a sub-group footer is laid out. It decides from the footer totals whether to show
    ''' the footer at all, and only fills the ratio texts when it will be shown.
    ''' </summary>
    Private Sub GrpFSUB_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFSUB.Format
        ' The footer totals are read back from the displayed text and converted to Decimal. The
        ' text therefore has to be convertible to a number at this point, or the conversion
        ' throws.
        decKOSU = txtMAKER_TOTAL_KOSU.Text
        decURKEI = txtMAKER_TOTAL_URKEI.Text
        decSORI = txtMAKER_TOTAL_ARA_KIN.Text

        ' A sub-group whose total quantity, sales and gross profit are all zero gets no footer
        ' line. This mirrors the detail-row suppression in FetchData.
        If decKOSU = 0 And decURKEI = 0 And decSORI = 0 Then
            GrpFSUB.Visible = False
        Else
            Call Subグループ_DataSet()
            GrpFSUB.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' The store footer is always shown, with no zero check, and its ratios are always
    ''' recalculated. The counter reset after it makes the next store start its stripe from 0.
    ''' </summary>
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format
        Call Sub店舗_DataSet()
        mintDetailCnt = 0
    End Sub

    '---------------------------------------------------
    '1999.06.04
    ' 機能：明細データ印字の為にデータセット
    '---------------------------------------------------
    Private Sub GrpHTenpo_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpHTENPO.Format

        'H16.01.13 天気はレポート天気のみ印字
        If gintRbnFlag2 = 1 Then
            ' The weather label is used only for daily output (gintRbnFlag2 = 1). It is made
            ' visible and cleared first, so a store with no weather, or the store-total header,
            ' prints an empty label rather than the previous store's weather.
            lblTENKI.Visible = True
            lblTENKI.Text = ""
            ' An empty store code means the store-total header, for which no weather lookup is
            ' made. A non-empty code must convert with CInt on the next lines.
            If lblH_TENPO_CD.Text.Trim = "" Then Exit Sub
            With gobjEigyo
                .mintKAISYA = gintIni会社         '会社コード
                .mintTENPO = CInt(lblH_TENPO_CD.Text)             '店舗コード
                ' The lookup date is the date From text of the print-range form with its slashes
                ' removed. For example, text in the form YYYY/MM/DD becomes YYYYMMDD.
                .mintYMD = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")  '年月日
                ' The label is filled only when the lookup reports success. Otherwise it stays
                ' empty from the earlier clear.
                If .Fnc日付_３天気名称 Then
                    lblTENKI.Text = "天候 : " & .mstrTENKINM1
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Fills the detail-row fields from mRow_Main: formatted amounts plus five percentages. Each
    ''' percentage is left blank whenever its numerator or denominator is zero, which avoids
    ''' division by zero and also blanks a zero result.
    ''' </summary>
    Private Sub Subアイテム_DataSet()

        ' The grouping patterns insert thousands separators; for example, 1234567 prints as
        ' "1,234,567". A # pattern never truncates, so the shorter pattern used for BARGAIN_KOSU
        ' still prints larger numbers in full.
        Me.Fields("STANDARD_KOSU").Value = Format(mRow_Main("D_KOSU"), "####,###,##0")                          '標準個数
        Me.Fields("BARGAIN_KOSU").Value = Format(mRow_Main("D_KOSU_S"), "##,###,##0")                  '特売
        Me.Fields("TOTAL_KOSU").Value = Format(mRow_Main("D_TOTAL_KOSU"), "####,###,##0")                      '合計
        Me.Fields("Z_TOTAL_KOSU").Value = Format(mRow_Main("ZD_TOTAL_KOSU"), "####,###,##0")                      '合計
        ' Year-over-year quantity compares this period's total to the ZD_ (previous-year) total.
        ' For example, 150 against 120 gives 150/120*100 = 125, printed "125.00%". A zero on
        ' either side prints blank instead.
        If CDec(mRow_Main("D_TOTAL_KOSU")) = 0 Or CDec(mRow_Main("ZD_TOTAL_KOSU")) = 0 Then  '前年同月比
            Me.Fields("ZENNEN_KOSU").Value = ""
        Else
            Me.Fields("ZENNEN_KOSU").Value = Format((CDec(mRow_Main("D_TOTAL_KOSU")) / CDec(mRow_Main("ZD_TOTAL_KOSU"))) * 100, "###0.00") & "%"
        End If
        Me.Fields("STANDARD_URKEI").Value = Format(mRow_Main("D_URKEI"), "####,###,##0")                        '標準売上
        Me.Fields("BARGAIN_URKEI").Value = Format(mRow_Main("D_URKEI_S"), "####,###,##0")                '特売
        Me.Fields("TOTAL_URKEI").Value = Format(mRow_Main("D_TOTAL_URKEI"), "####,###,##0")                    '合計
        Me.Fields("Z_TOTAL_URKEI").Value = Format(mRow_Main("ZD_TOTAL_URKEI"), "####,###,##0")                    '合計
        ' The same year-over-year rule for sales. For example, 80000 against 100000 gives
        ' "80.00%", and negative totals give negative percentages.
        If CDec(mRow_Main("D_TOTAL_URKEI")) = 0 Or CDec(mRow_Main("ZD_TOTAL_URKEI")) = 0 Then '前年同月比
            Me.Fields("ZENNEN_URKEI").Value = ""
        Else
            Me.Fields("ZENNEN_URKEI").Value = Format((CDec(mRow_Main("D_TOTAL_URKEI")) / CDec(mRow_Main("ZD_TOTAL_URKEI"))) * 100, "###0.00") & "%"
        End If
        Me.Fields("STANDARD_ARA_KIN").Value = Format(mRow_Main("D_SORI"), "####,###,##0")                      '標準粗利額
        ' The standard margin rate is gross profit over sales for the standard part only. For
        ' example, D_SORI 300 and D_URKEI 1200 give 300/1200*100 = 25, printed "25.00%".
        If CDec(mRow_Main("D_SORI")) = 0 Or CDec(mRow_Main("D_URKEI")) = 0 Then
            Me.Fields("STANDARD_ARA").Value = ""
        Else
            Me.Fields("STANDARD_ARA").Value = Format((CDec(mRow_Main("D_SORI")) / CDec(mRow_Main("D_URKEI"))) * 100, "###0.00") & "%"
        End If
        Me.Fields("BARGAIN_ARA_KIN").Value = Format(mRow_Main("D_SORI_S"), "####,###,##0")             '特売
        ' The bargain margin rate uses the _S columns and follows the same blank-on-zero rule as
        ' the standard rate.
        If CDec(mRow_Main("D_SORI_S")) = 0 Or CDec(mRow_Main("D_URKEI_S")) = 0 Then
            Me.Fields("BARGAIN_ARA").Value = ""
        Else
            Me.Fields("BARGAIN_ARA").Value = Format((CDec(mRow_Main("D_SORI_S")) / CDec(mRow_Main("D_URKEI_S"))) * 100, "###0.00") & "%"
        End If
        Me.Fields("TOTAL_ARA_KIN").Value = Format(mRow_Main("D_TOTAL_SORI"), "####,###,##0")                   '合計
        Me.Fields("Z_TOTAL_ARA_KIN").Value = Format(mRow_Main("ZD_TOTAL_SORI"), "####,###,##0")                   '合計
        ' The overall margin rate uses the D_TOTAL_ columns, so it can differ from the average of
        ' the standard and bargain rates when their sales differ.
        If CDec(mRow_Main("D_TOTAL_SORI")) = 0 Or CDec(mRow_Main("D_TOTAL_URKEI")) = 0 Then
            Me.Fields("TOTAL_ARA").Value = ""
        Else
            Me.Fields("TOTAL_ARA").Value = Format((CDec(mRow_Main("D_TOTAL_SORI")) / CDec(mRow_Main("D_TOTAL_URKEI"))) * 100, "###0.00") & "%"
        End If
        ' Despite its ARA_KIN name, this field holds a percentage: this period's total gross
        ' profit over the previous year's. For example, 600 against 500 gives "120.00%".
        If CDec(mRow_Main("D_TOTAL_SORI")) = 0 Or CDec(mRow_Main("ZD_TOTAL_SORI")) = 0 Then
            Me.Fields("ZENNEN_ARA_KIN").Value = ""
        Else
            Me.Fields("ZENNEN_ARA_KIN").Value = Format((CDec(mRow_Main("D_TOTAL_SORI")) / CDec(mRow_Main("ZD_TOTAL_SORI"))) * 100, "###0.00") & "%" '20050818
        End If
    End Sub

    ''' <summary>
    ''' Computes the sub-group footer's percentages from the footer's own total text boxes, with the
    ''' same formulas and blank-on-zero rules as Subアイテム_DataSet. Because it works on the group
    ''' totals, the footer ratio is a ratio of sums, not an average of row ratios.
    ''' </summary>
    Private Sub Subグループ_DataSet()
        ' Each text is converted with CDec before the zero test. A text that does not convert
        ' stops the footer, so the total boxes must hold numeric text when this runs.
        If CDec(txtMAKER_TOTAL_KOSU.Text) = 0 Or CDec(txtMAKER_Z_TOTAL_KOSU.Text) = 0 Then
            txtMAKER_ZENNEN_KOSU.Text = ""
        Else
            txtMAKER_ZENNEN_KOSU.Text = Format(CDec(txtMAKER_TOTAL_KOSU.Text) / CDec(txtMAKER_Z_TOTAL_KOSU.Text) * 100, "###0.00") & "%" '20050818
        End If

        If CDec(txtMAKER_TOTAL_URKEI.Text) = 0 Or CDec(txtMAKER_Z_TOTAL_URKEI.Text) = 0 Then
            txtMAKER_ZENNEN_URKEI.Text = ""
        Else
            txtMAKER_ZENNEN_URKEI.Text = Format(CDec(txtMAKER_TOTAL_URKEI.Text) / CDec(txtMAKER_Z_TOTAL_URKEI.Text) * 100, "###0.00") & "%" '20050818
        End If

        ' The margin rates mirror the detail logic. For example, a footer with standard gross
        ' profit 900 and standard sales 3600 prints "25.00%".
        If CDec(txtMAKER_STANDARD_ARA_KIN.Text) = 0 Or CDec(txtMAKER_STANDARD_URKEI.Text) = 0 Then
            txtMAKER_STANDARD_ARA.Text = ""
        Else
            txtMAKER_STANDARD_ARA.Text = Format(CDec(txtMAKER_STANDARD_ARA_KIN.Text) / CDec(txtMAKER_STANDARD_URKEI.Text) * 100, "###0.00") & "%"
        End If

        If CDec(txtMAKER_BARGAIN_ARA_KIN.Text) = 0 Or CDec(txtMAKER_BARGAIN_URKEI.Text) = 0 Then
            txtMAKER_BARGAIN_ARA.Text = ""
        Else
            txtMAKER_BARGAIN_ARA.Text = Format(CDec(txtMAKER_BARGAIN_ARA_KIN.Text) / CDec(txtMAKER_BARGAIN_URKEI.Text) * 100, "###0.00") & "%"
        End If

        If CDec(txtMAKER_TOTAL_ARA_KIN.Text) = 0 Or CDec(txtMAKER_TOTAL_URKEI.Text) = 0 Then
            txtMAKER_TOTAL_ARA.Text = ""
        Else
            txtMAKER_TOTAL_ARA.Text = Format(CDec(txtMAKER_TOTAL_ARA_KIN.Text) / CDec(txtMAKER_TOTAL_URKEI.Text) * 100, "###0.00") & "%"
        End If

        If CDec(txtMAKER_TOTAL_ARA_KIN.Text) = 0 Or CDec(txtMAKER_Z_TOTAL_ARA_KIN.Text) = 0 Then
            txtMAKER_ZENNEN_ARA_KIN.Text = ""
        Else
            txtMAKER_ZENNEN_ARA_KIN.Text = Format(CDec(txtMAKER_TOTAL_ARA_KIN.Text) / CDec(txtMAKER_Z_TOTAL_ARA_KIN.Text) * 100, "###0.00") & "%" '20050818
        End If
    End Sub

    ''' <summary>
    ''' Computes the store footer's percentages from the store total boxes. It uses the same
    ''' formulas and blank-on-zero rules as the sub-group footer.
    ''' </summary>
    Private Sub Sub店舗_DataSet()
        If CDec(txtTENPO_TOTAL_KOSU.Text) = 0 Or CDec(txtTENPO_Z_TOTAL_KOSU.Text) = 0 Then
            txtTENPO_ZENNEN_KOSU.Text = ""
        Else
            txtTENPO_ZENNEN_KOSU.Text = Format((CDec(txtTENPO_TOTAL_KOSU.Text) / CDec(txtTENPO_Z_TOTAL_KOSU.Text)) * 100, "###0.00") & "%" '20050818
        End If

        If CDec(txtTENPO_TOTAL_URKEI.Text) = 0 Or CDec(txtTENPO_Z_TOTAL_URKEI.Text) = 0 Then
            txtTENPO_ZENNEN_URKEI.Text = ""
        Else
            txtTENPO_ZENNEN_URKEI.Text = Format((CDec(txtTENPO_TOTAL_URKEI.Text) / CDec(txtTENPO_Z_TOTAL_URKEI.Text)) * 100, "###0.00") & "%" '20050818
        End If

        If CDec(txtTENPO_STANDARD_ARA_KIN.Text) = 0 Or CDec(txtTENPO_STANDARD_URKEI.Text) = 0 Then
            txtTENPO_STANDARD_ARA.Text = ""
        Else
            txtTENPO_STANDARD_ARA.Text = Format(CDec(txtTENPO_STANDARD_ARA_KIN.Text) / CDec(txtTENPO_STANDARD_URKEI.Text) * 100, "###0.00") & "%"
        End If

        If CDec(txtTENPO_BARGAIN_ARA_KIN.Text) = 0 Or CDec(txtTENPO_BARGAIN_URKEI.Text) = 0 Then
            txtTENPO_BARGAIN_ARA.Text = ""
        Else
            txtTENPO_BARGAIN_ARA.Text = Format(CDec(txtTENPO_BARGAIN_ARA_KIN.Text) / CDec(txtTENPO_BARGAIN_URKEI.Text) * 100, "###0.00") & "%"
        End If

        If CDec(txtTENPO_TOTAL_ARA_KIN.Text) = 0 Or CDec(txtTENPO_TOTAL_URKEI.Text) = 0 Then
            txtTENPO_TOTAL_ARA.Text = ""
        Else
            txtTENPO_TOTAL_ARA.Text = Format(CDec(txtTENPO_TOTAL_ARA_KIN.Text) / CDec(txtTENPO_TOTAL_URKEI.Text) * 100, "###0.00") & "%"
        End If

        ' The store year-over-year gross-profit ratio, as in the detail row. For example, 1000
        ' against 0 prints blank because the previous-year total is zero.
        If CDec(txtTENPO_TOTAL_ARA_KIN.Text) = 0 Or CDec(txtTENPO_Z_TOTAL_ARA_KIN.Text) = 0 Then
            txtTENPO_ZENNEN_ARA_KIN.Text = ""
        Else
            txtTENPO_ZENNEN_ARA_KIN.Text = Format((CDec(txtTENPO_TOTAL_ARA_KIN.Text) / CDec(txtTENPO_Z_TOTAL_ARA_KIN.Text)) * 100, "###0.00") & "%" '20050818
        End If
    End Sub

    ''' <summary>
    ''' Builds the printed search-condition block and the heading labels. It collects the active
    ''' conditions into a table, orders them by their POSY position, and hands the ordered rows to
    ''' Sub検索条件設定 to fill the slot labels. It then sets the three option labels and the seventeen
    ''' column headings.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        Dim dtbTitleSort As DataView            'データ並び替え用
        Dim dtbTitle As New DataTable           'データテーブル
        Dim dtbTitle_New As DataTable          'データテーブル

        ' The sort key names the POSY column. It is used as the DataView sort expression, so
        ' conditions print in ascending POSY order, not in the order they were collected.
        Dim dtbTitleSort_Key As String = " POSY "
        Dim intJ As Integer
        Dim intK As Integer
        Dim dtbTitlerow As DataRowView

        '検索条件
        Call subdtbTitle_New_Set(dtbTitle)

        '条件数    
        intJ = -1
        ' intJ starts at -1 and is raised once per added row. It ends as the index of the last
        ' row, so with three conditions it is 2, and with none it stays -1 and no slot is filled.
        Call Sub検索条件格納(dtbTitle, intJ)

        '並び換え 
        dtbTitleSort = dtbTitle.DefaultView
        ' The clone copies only the columns. Importing the rows while walking the sorted view
        ' gives a table whose physical row order matches POSY, which Sub検索条件設定 relies on when it
        ' reads rows by index.
        dtbTitle_New = dtbTitle.Clone
        dtbTitleSort.Sort = dtbTitleSort_Key

        For Each dtbTitlerow In dtbTitleSort
            dtbTitle_New.ImportRow(dtbTitlerow.Row)
        Next

        ' The unsorted table is cleared and replaced by the sorted copy before printing. intJ
        ' stays valid because the copy holds exactly the same rows.
        dtbTitle.Clear()
        dtbTitle = dtbTitle_New

        '条件を印字
        Call Sub検索条件設定(dtbTitle, intJ)
        dtbTitle = Nothing

        '日付条件の出力
        intK = 2
        ' Entry 2 of gudtラジオボックス項目Data feeds lbl11, and its option number is gintRbn2_Type. The
        ' label text is the group name, two spaces, then the chosen option's name.
        If gudtラジオボックス項目Data(intK).mintFlag = 1 Then
            lbl11.Visible = True
            ' Option numbers 1 to 8 pick mstrchkNm1 to mstrchkNm8. Any other number still makes
            ' the label visible but leaves its text as the layout had it.
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm8
                Case Else
            End Select
        End If

        intK = 1
        ' Entry 1 drives lbl12 through gintRbn1_Type, using the same flag test and name-joining
        ' rule as lbl11.
        If gudtラジオボックス項目Data(intK).mintFlag = 1 Then
            lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm8
                Case Else
            End Select
        End If

        intK = 3
        ' Entry 3 drives lbl13 through gintRbn3_Type. A label is shown only when its entry's
        ' mintFlag is 1, so unused options stay as the layout sets them.
        If gudtラジオボックス項目Data(intK).mintFlag = 1 Then
            lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(intK).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intK).mstrchkNm8
                Case Else
            End Select
        End If

        'ヘッダの印字
        intK = 1
        ' All seventeen column headings come from entry 1 of gudt帳票ヘッダー項目Data, so changing heading
        ' text needs no change here.
        lblH1.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm1
        lblH2.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm2
        lblH3.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm3
        lblH4.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm4
        lblH5.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm5
        lblH6.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm6
        lblH7.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm7
        lblH8.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm8
        lblH9.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm9
        lblH10.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm10
        lblH11.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm11
        lblH12.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm12
        lblH13.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm13
        lblH14.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm14
        lblH15.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm15
        lblH16.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm16
        lblH17.Text = gudt帳票ヘッダー項目Data(intK).mstrHeaderNm17

    End Sub
   
    '----------------------------------------
    ' 機能:帳票の検索条件用データテーブル作成
    '----------------------------------------
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)
        ' Defines the condition table's five columns with defaults. Any column a row never sets
        ' then reads as an empty string or 0, so a row without a To value gets TOFLAG 0 and no
        ' range is shown.
        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", GetType(System.String))
        dtbtitle.Columns.Add("POSY", GetType(System.Int32))
        dtbtitle.Columns.Add("FROM", GetType(System.String))
        ' The column is named "To", while rows write "TO". DataTable column lookup by name falls
        ' back to a case-insensitive match when the name is unambiguous, so both refer to this
        ' column.
        dtbtitle.Columns.Add("To", GetType(System.String))
        dtbtitle.Columns.Add("TOFLAG", GetType(System.Int32))

        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    '----------------------------------------
    ' 機能:検索条件を格納します。
    '----------------------------------------
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        ' Scans condition slots 1 to 23 of the print-range form and adds one row per condition to
        ' be printed. intJ is raised for each row, so the caller learns the last row index.
        Dim dtbTitlerow As DataRow
        Dim intI As Integer

        ' Each case reads its own From and To text boxes on gFrmプリント範囲. A mintFlag of 1 adds a
        ' normal range row, and cases 1, 6, 7, 8 and 19 also turn a flag of 10 or 11 into a 自由選択
        ' row.
        For intI = 1 To 23
            Select Case intI
                Case 1 '店舗
                    ' The store row is added when its flag is 1 or when gintIni処理店舗 differs from
                    ' 99999. So, unlike the other cases, a configured store value alone is enough
                    ' to print it.
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt店舗From.Text
                        ' The To text and its flag are stored only when gintIni処理店舗 is 99999. In
                        ' any other case only the From store prints, because TOFLAG keeps its
                        ' default of 0.
                        If gintIni処理店舗 = 99999 Then
                            dtbTitlerow.Item("TO") = gFrmプリント範囲.txt店舗To.Text
                            dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        End If
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                    ' A flag of 10 or 11 records the condition as 自由選択 with no range. If the first
                    ' branch also fired, the same store condition appears twice.
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 10 Or _
                       gFrmプリント範囲.gudt項目Data(intI).mintFlag = 11 Then
                        intJ = intJ + 1

                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = "自由選択"
                        dtbTitlerow.Item("TO") = ""
                        dtbTitlerow.Item("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If

                Case 2 '年月
                    ' The year-month row depends on whether the form's label is visible, not on a
                    ' flag value, so its presence follows the form's layout state.
                    If gFrmプリント範囲.lbl年月.Visible = True Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt年月From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt年月To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 3 '日付
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1

                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt日付From.Text
                        ' The date To value is stored only while its text box is visible. With the
                        ' box hidden, TOFLAG stays 0 and the slot shows just the From date.
                        If gFrmプリント範囲.txt日付To.Visible = True Then
                            dtbTitlerow.Item("TO") = gFrmプリント範囲.txt日付To.Text
                            dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        End If
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 4 '大分類
                    ' Cases 4 onward follow one pattern: name without asterisks, From, To, and the
                    ' form's own To flag, with POSY taken from the condition's entry.
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt大分類From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt大分類To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 5 '分類
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt分類From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt分類To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 6 '部門
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt部門From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt部門To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                    ' Department, supplier, maker and season conditions can also be 自由選択. The row
                    ' then prints the caption with an empty To and TOFLAG 0.
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 10 Or _
                       gFrmプリント範囲.gudt項目Data(intI).mintFlag = 11 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = "自由選択"
                        dtbTitlerow.Item("TO") = ""
                        dtbTitlerow.Item("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If

                Case 7 '仕入先
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt仕入先From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt仕入先To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 10 Or _
                       gFrmプリント範囲.gudt項目Data(intI).mintFlag = 11 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = "自由選択"
                        dtbTitlerow.Item("TO") = ""
                        dtbTitlerow.Item("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 8 'メーカー
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txtメーカーTo.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 10 Or _
                       gFrmプリント範囲.gudt項目Data(intI).mintFlag = 11 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = "自由選択"
                        dtbTitlerow.Item("TO") = ""
                        dtbTitlerow.Item("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If

                Case 9 '商品
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt商品From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt商品To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 10 '得意先
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt得意先From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt得意先To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 11 '担当者
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt担当者From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt担当者To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 12 'クラス
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txtクラスTo.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 13 '委託
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt委託From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt委託To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 14 'レポート
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txtレポートTo.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 15 'レジ
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txtレジFrom.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txtレジTo.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If

                Case 16 '品番
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt品番From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt品番to.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 17 'カラー
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txtカラーTo.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 18 'サイズ
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txtサイズTo.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 19 '季節
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt季節From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt季節To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 10 Or _
                       gFrmプリント範囲.gudt項目Data(intI).mintFlag = 11 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = "自由選択"
                        dtbTitlerow.Item("TO") = ""
                        dtbTitlerow.Item("TOFLAG") = 0
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If

                ' Cases 20 to 23 read four separate date-range box pairs on the form. Each is
                ' added only when its own flag is 1.
                Case 20 'H16.11.13
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt年月日From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt年月日To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 21 'H19.04.06
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt年月日２From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt年月日２To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 22 'H19.04.06
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt年月日３From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt年月日３To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
                Case 23 'H31.07.26
                    If gFrmプリント範囲.gudt項目Data(intI).mintFlag = 1 Then
                        intJ = intJ + 1
                        dtbTitlerow = dtbTitle.NewRow()
                        dtbTitlerow.Item("POSY") = gFrmプリント範囲.gudt項目Data(intI).mintPosY
                        dtbTitlerow.Item("NAME") = Replace(gFrmプリント範囲.gudt項目Data(intI).mstrName, "*", "")
                        dtbTitlerow.Item("FROM") = gFrmプリント範囲.txt年月日４From.Text
                        dtbTitlerow.Item("TO") = gFrmプリント範囲.txt年月日４To.Text
                        dtbTitlerow.Item("TOFLAG") = gFrmプリント範囲.gudt項目Data(intI).mintToTxtFlag
                        dtbTitle.Rows.Add(dtbTitlerow)
                    End If
            End Select
        Next
    End Sub

    '-----------------------------------------------------
    ' 機能:検索条件の設定をします。
    '-----------------------------------------------------
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        ' Places the ordered condition rows into the ten label slots, row 0 into slot 1 and so on.
        ' It reads rows by index, so the table must already be in print order.
        Dim intI As Integer     '検索条件内容の数分のカウンタ
        Dim drTitlerow As DataRow   '検索条件のヘッダーの行数分のカウンタ

        ' intmax is the last row index produced by Sub検索条件格納. With -1 the loop body never runs,
        ' and rows past index 9 are dropped because no case handles them.
        For intI = 0 To intmax
            drTitlerow = dtbTitle.Rows(intI)
            Select Case intI
                Case 0
                    ' The Kara and To labels appear only when TOFLAG is 1. A slot with TOFLAG 0
                    ' prints just its name and From value, and its To label keeps its layout
                    ' state.
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = drTitlerow.Item("TO")
                    End If
                    ' The name and From labels are always made visible for a slot that has a row.
                    ' Slots without a row are never touched and keep whatever visibility the
                    ' layout gives them.
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = drTitlerow.Item("NAME")
                    lbl1From.Text = drTitlerow.Item("FROM")
                Case 1
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = drTitlerow.Item("TO")
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = drTitlerow.Item("NAME")
                    lbl2From.Text = drTitlerow.Item("FROM")
                Case 2
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = drTitlerow.Item("TO")
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = drTitlerow.Item("NAME")
                    lbl3From.Text = drTitlerow.Item("FROM")
                Case 3
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = drTitlerow.Item("TO")
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = drTitlerow.Item("NAME")
                    lbl4From.Text = drTitlerow.Item("FROM")
                Case 4
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = drTitlerow.Item("TO")
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = drTitlerow.Item("NAME")
                    lbl5From.Text = drTitlerow.Item("FROM")
                Case 5
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = drTitlerow.Item("TO")
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = drTitlerow.Item("NAME")
                    lbl6From.Text = drTitlerow.Item("FROM")
                Case 6
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = drTitlerow.Item("TO")
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = drTitlerow.Item("NAME")
                    lbl7From.Text = drTitlerow.Item("FROM")
                Case 7
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = drTitlerow.Item("TO")
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = drTitlerow.Item("NAME")
                    lbl8From.Text = drTitlerow.Item("FROM")
                Case 8
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = drTitlerow.Item("TO")
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = drTitlerow.Item("NAME")
                    lbl9From.Text = drTitlerow.Item("FROM")
                ' The tenth slot is the last one. An eleventh condition produces a row but has
                ' nowhere to print.
                Case 9
                    If CInt(drTitlerow.Item("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = drTitlerow.Item("TO")
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = drTitlerow.Item("NAME")
                    lbl10From.Text = drTitlerow.Item("FROM")

            End Select
        Next
    End Sub

End Class
