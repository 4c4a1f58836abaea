''' <summary>
''' Report over gdtbMain, grouped by product category. Each detail row shows the order side, the
''' receipt side or both, according to the TYPE column. The header lists the dialog's filters and
''' options, and progress is pushed to gFrmプリント範囲.
''' </summary>
Public Class RptSK5033_Out
    Inherits DataDynamics.ActiveReports.ActiveReport
    ''' <summary>
    ''' Row cursor into gdtbMain, starting at 0. DataInitialize does not reset it, so an instance
    ''' walks the table once; printing again needs a new instance.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Detail rows formatted so far; even counts get the grey band.
    ''' Overwritten with 0 in DataInitialize, so the banding always starts on the first row
    ''' regardless of this initial value.
    ''' </summary>
    Dim mintDetailCnt As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' Read once, when the instance is built, so gdtbMain must already hold every row before New is
    ''' called. Rows added later are never fetched, and rows removed later make FetchData index past
    ''' the end.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer
    Dim mbln1LinePrint As Boolean
    Dim mintSeq As Integer
    Dim mintTenpo As Integer
    Dim mintInitFlag As Integer
    ''' <summary>
    ''' Current row of gdtbMain, set at the top of each FetchData call and read only inside that
    ''' call. Every column FetchData reads (TYPE, HINKUBN, HKNAME, HINFLAG and the per-side columns)
    ''' must exist in gdtbMain, or Item throws for that row.
    ''' </summary>
    Dim Row_M As DataRow

    ''' <summary>
    ''' TYPE of the current row, converted with CInt and used to choose the FetchData branch. A
    ''' DBNull or non-numeric TYPE throws before any per-side field is set for that row.
    ''' </summary>
    Dim intType As Integer
    ''' <summary>
    ''' Per-row amounts for the order side (H) and the receipt side (S): quantity times unit price
    ''' (Ukei) and quantity times HDKIN or SDKIN (Dkei). Each branch recomputes only its own side.
    ''' In a TYPE 1 row, decSUkei and decSDkei still hold an earlier row's values, but that branch
    ''' never writes them to Fields.
    ''' </summary>
    Dim decHUkei As Decimal
    Dim decSUkei As Decimal
    Dim decHDkei As Decimal
    Dim decSDkei As Decimal

    Dim intBakHinKubn As Integer
    Dim strHinban_Bak As String
    Dim intHinban As Integer

    ''' <summary>
    ''' Field initializers, including the row count taken from gdtbMain, run after MyBase.New and
    ''' before InitializeReport. The count therefore reflects the table at the moment the report
    ''' object is created, not when it is run.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Must run before any report event fires, because every handler below reads section and
        ' control fields that stay Nothing until InitializeReport assigns them.
        InitializeReport()
    End Sub

    Public Sub InitializeReport()
        ' Controls are bound by their position in each section of the .rpx layout, not by name.
        ' Adding, removing or reordering a control in the designer shifts every index after it.
        ' The next control is then assigned to the wrong field, or the CType throws when the
        ' control types differ.
        Me.LoadLayout(Me.GetType, "SK5033.RptSK5033_Out.rpx")
        ' Sections are fetched by name rather than by index, so they depend on the section names
        ' in the .rpx file. All five must be assigned before the control lookups below, which read
        ' their Controls collections.
        Me.GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GH_HINKUBN = CType(Me.Sections("GH_HINKUBN"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GF_HINKUBN = CType(Me.Sections("GF_HINKUBN"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter = CType(Me.Sections("GroupFooter"), DataDynamics.ActiveReports.GroupFooter)
        ' GrpHead holds 75 controls here, indices 0 to 74. The index order follows the layout
        ' file, not the numbering in the names. For example, lbl4Kara sits at 21 before lbl3Kara
        ' at 22, and lbl12 at 54 before lbl11 at 55.
        Me.txtHead = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Line)
        Me.lbl1 = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lblH101 = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lblH102 = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lblH103 = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lblH104 = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lblH105 = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lblH106 = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lblH107 = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lblH108 = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lblH109 = CType(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lblH110 = CType(Me.GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lblH111 = CType(Me.GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lblH112 = CType(Me.GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lblH113 = CType(Me.GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lblH114 = CType(Me.GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lblH115 = CType(Me.GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        Me.Label = CType(Me.GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        Me.Label2 = CType(Me.GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lblH100 = CType(Me.GrpHead.Controls(74), DataDynamics.ActiveReports.Label)
        ' Detail holds indices 0 to 19: eight order-side labels (0 to 7), seven receipt-side
        ' labels (8 to 14), then the category name, category code, the two Dkei labels and the
        ' flag label. FetchData toggles the fifteen side labels and lblHKName on every row.
        ' lblHinkubn, lblHDKEI, lblSDKEI and lblHinFlag are never toggled, so they keep the
        ' layout's visibility.
        Me.lblHMaker = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblHHinban = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblHHinbanNm = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblHKosu = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblHUKIN = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblHUKEI = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblHDenp = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblHNDate = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblSMaker = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblSHinban = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblSHinbanNm = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblSKosu = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblSUkin = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblSUKEI = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblSDENP = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblHKName = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblHinkubn = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblHDKEI = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblSDKEI = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblHinFlag = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.Label)
        ' GF_HINKUBN holds 14 controls. GF_HINKUBN_Format reads txtSHUKEI, txtSSUKEI, txtSHDKEI
        ' and txtSSDKEI back as text and writes its results to txtUkei and txtRitu. lblSHKOSU is
        ' cast to a TextBox even though its name starts with lbl.
        Me.Line = CType(Me.GF_HINKUBN.Controls(0), DataDynamics.ActiveReports.Line)
        Me.Label7 = CType(Me.GF_HINKUBN.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblSHKOSU = CType(Me.GF_HINKUBN.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtSHDKEI = CType(Me.GF_HINKUBN.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtSHUKEI = CType(Me.GF_HINKUBN.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtSSKOSU = CType(Me.GF_HINKUBN.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtSSDKEI = CType(Me.GF_HINKUBN.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSSUKEI = CType(Me.GF_HINKUBN.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtUkei = CType(Me.GF_HINKUBN.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtRitu = CType(Me.GF_HINKUBN.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtHinban = CType(Me.GF_HINKUBN.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.TextBox = CType(Me.GF_HINKUBN.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.TextBox1 = CType(Me.GF_HINKUBN.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.TextBox2 = CType(Me.GF_HINKUBN.Controls(13), DataDynamics.ActiveReports.TextBox)
    End Sub

    ''' <summary>
    ''' The sections are declared WithEvents so the Handles clauses on Detail_Format,
    ''' GF_HINKUBN_Format and GH_HINKUBN_Format attach. They start as Nothing, and the handlers are
    ''' hooked only when InitializeReport assigns the sections. No section event can reach these
    ''' handlers before that point.
    ''' </summary>
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GH_HINKUBN As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GF_HINKUBN As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter As DataDynamics.ActiveReports.GroupFooter = Nothing
    ''' <summary>
    ''' Header controls. Unlike the sections, these are plain fields with no event wiring. The
    ''' filter, option and caption labels among them are set once, from sub検索条件設定処理 during
    ''' DataInitialize.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Ten header slots, lbl1 to lbl10, each with a name label, a From label, a Kara separator and
    ''' a To label. Sub検索条件設定 fills slot n from the n-th filter row in ascending POSY order.
    ''' </summary>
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
    Private lbl13 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Column captions lblH100 to lblH115 are set in sub検索条件設定処理 from header set 1. The exception
    ''' is lblH108, whose text depends on gintType_S.
    ''' </summary>
    Private lblH101 As DataDynamics.ActiveReports.Label
    Private lblH102 As DataDynamics.ActiveReports.Label
    Private lblH103 As DataDynamics.ActiveReports.Label
    Private lblH104 As DataDynamics.ActiveReports.Label
    Private lblH105 As DataDynamics.ActiveReports.Label
    Private lblH106 As DataDynamics.ActiveReports.Label
    Private lblH107 As DataDynamics.ActiveReports.Label
    Private lblH108 As DataDynamics.ActiveReports.Label
    Private lblH109 As DataDynamics.ActiveReports.Label
    Private lblH110 As DataDynamics.ActiveReports.Label
    Private lblH111 As DataDynamics.ActiveReports.Label
    Private lblH112 As DataDynamics.ActiveReports.Label
    Private lblH113 As DataDynamics.ActiveReports.Label
    Private lblH114 As DataDynamics.ActiveReports.Label
    Private lblH115 As DataDynamics.ActiveReports.Label
    Private Label As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label
    Private lblH100 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Detail labels. FetchData switches their Visible flags for every row, so from the first row
    ''' on it overrides any visibility the designer gives the fifteen side labels.
    ''' </summary>
    Private lblHMaker As DataDynamics.ActiveReports.Label
    Private lblHHinban As DataDynamics.ActiveReports.Label
    Private lblHHinbanNm As DataDynamics.ActiveReports.Label
    Private lblHKosu As DataDynamics.ActiveReports.Label
    Private lblHUKIN As DataDynamics.ActiveReports.Label
    Private lblHUKEI As DataDynamics.ActiveReports.Label
    Private lblHDenp As DataDynamics.ActiveReports.Label
    Private lblHNDate As DataDynamics.ActiveReports.Label
    Private lblSMaker As DataDynamics.ActiveReports.Label
    Private lblSHinban As DataDynamics.ActiveReports.Label
    Private lblSHinbanNm As DataDynamics.ActiveReports.Label
    Private lblSKosu As DataDynamics.ActiveReports.Label
    Private lblSUkin As DataDynamics.ActiveReports.Label
    Private lblSUKEI As DataDynamics.ActiveReports.Label
    Private lblSDENP As DataDynamics.ActiveReports.Label
    Private lblHKName As DataDynamics.ActiveReports.Label
    Private lblHinkubn As DataDynamics.ActiveReports.Label
    Private lblHDKEI As DataDynamics.ActiveReports.Label
    Private lblSDKEI As DataDynamics.ActiveReports.Label
    Private lblHinFlag As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private Label7 As DataDynamics.ActiveReports.Label
    Private lblSHKOSU As DataDynamics.ActiveReports.TextBox
    Private txtSHDKEI As DataDynamics.ActiveReports.TextBox
    Private txtSHUKEI As DataDynamics.ActiveReports.TextBox
    Private txtSSKOSU As DataDynamics.ActiveReports.TextBox
    Private txtSSDKEI As DataDynamics.ActiveReports.TextBox
    Private txtSSUKEI As DataDynamics.ActiveReports.TextBox
    Private txtUkei As DataDynamics.ActiveReports.TextBox
    Private txtRitu As DataDynamics.ActiveReports.TextBox
    Private txtHinban As DataDynamics.ActiveReports.TextBox
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Runs once before fetching. It lays out the filter and option header, defines every unbound
    ''' field that FetchData fills, and resets the per-run counters. The fields must exist before
    ''' FetchData assigns them, or the lookup by name fails.
    ''' </summary>
    Private Sub RptSK5033_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        'タイトル処理ｺｰﾄﾞ
        Call sub検索条件設定処理()

        'パラメータフォーム進捗バー初期化
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = mintDetailMax
        ' The 25 names added here are the full set written anywhere in this class: five header
        ' fields, HINKUBN, HKNAME, nine order-side fields, eight receipt-side fields and HINFLAG.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        ' HINKUBN and HINFLAG receive Integer values in FetchData. HKNAME and all per-side fields
        ' receive strings, either names or text produced by Format.
        Me.Fields.Add("HINKUBN")
        Me.Fields.Add("HKNAME")
        Me.Fields.Add("HMAKER")
        Me.Fields.Add("HHINBAN")
        Me.Fields.Add("HHINBANNM")
        Me.Fields.Add("HKOSU")
        Me.Fields.Add("HUKIN")
        Me.Fields.Add("HUKEI")
        Me.Fields.Add("HDKEI")
        Me.Fields.Add("HDENP")
        Me.Fields.Add("HNDATE")
        ' The receipt side has no date field, so HNDATE is the only date written for a detail row.
        Me.Fields.Add("SMAKER")
        Me.Fields.Add("SHINBAN")
        Me.Fields.Add("SHINBANNM")
        Me.Fields.Add("SKOSU")
        Me.Fields.Add("SUKIN")
        Me.Fields.Add("SUKEI")
        Me.Fields.Add("SDKEI")
        Me.Fields.Add("SDENP")
        Me.Fields.Add("HINFLAG")

        mintDetailCnt = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True                       '#2002/12/05 追加
        ' The five header fields are assigned only here, so their values stay fixed for the whole
        ' run. The print time is the moment DataInitialize ran, not the moment any later page is
        ' produced.
        Me.Fields("TITLE").Value = gHeaderTitle     'ヘッダータイトル(Tilte.textより取得)
        Me.Fields("PGMID").Value = gstrPGMID        'プログラムID(データ論理より取得)
        Me.Fields("VER").Value = gstrVER            'ＶＥＲ(データ論理より取得)
        ' The "#######0" mask has no group separator and forces at least one digit, so 0 prints as
        ' 0 and 12345 as 12345.
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        strHinban_Bak = ""
        intHinban = 0
    End Sub

    ''' <summary>
    ''' The engine calls this once per detail row. Each call reads gdtbMain row mintI, sets the
    ''' fields and label visibility for that row and advances mintI by one. The call after the last
    ''' row reports EOF instead.
    ''' </summary>
    Private Sub RptSK5033_Out_FetchData(ByVal sender As Object, _
            ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) _
            Handles Me.FetchData

        ' Ends the data once every row of gdtbMain has been fetched. With an empty table, EOF is
        ' set on the first call and no detail rows print.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        ' Rows are taken strictly by position. Nothing here sorts or filters, so the printed order
        ' is gdtbMain's row order as it stands.
        Row_M = gdtbMain.Rows(mintI)
        ' CInt throws on DBNull or non-numeric text. A fractional TYPE rounds half to even, so 1.5
        ' becomes 2 and takes the receipt-only branch.
        intType = CInt(Row_M.Item("TYPE"))

        ' Visibility set on a Detail label stays in force for every later row. So all
        ' side-specific labels are hidden here first, and each TYPE branch then turns on only its
        ' own. Without this, a one-sided row would show the other side's labels from the row
        ' before.
        lblHMaker.Visible = False
        lblHHinban.Visible = False
        lblHHinbanNm.Visible = False
        lblHKosu.Visible = False
        lblHUKIN.Visible = False
        lblHUKEI.Visible = False
        lblHDenp.Visible = False
        lblHNDate.Visible = False
        lblSMaker.Visible = False
        lblSHinban.Visible = False
        lblSHinbanNm.Visible = False
        lblSKosu.Visible = False
        lblSUkin.Visible = False
        lblSUKEI.Visible = False
        lblSDENP.Visible = False
        ' Unlike the side labels, lblHKName is switched on for every row before the TYPE branch
        ' runs, never off.
        lblHKName.Visible = True
        ' The category code, name and flag are set for every TYPE before the branch, so they never
        ' carry over from the previous row. A DBNull in any of these three columns throws here.
        Me.Fields("HINKUBN").Value = CInt(Row_M.Item("HINKUBN"))
        Me.Fields("HKNAME").Value = CStr(Row_M.Item("HKNAME"))
        Me.Fields("HINFLAG").Value = CInt(Row_M.Item("HINFLAG"))

        ' TYPE 0 fills both sides, 1 only the order side and 2 only the receipt side. Any other
        ' value leaves every side label hidden, so only the category name prints. Nothing clears
        ' Fields between rows, so values not assigned in a branch keep what the previous row set.
        Select Case intType
            ' Both sides on one row. The product columns (maker, code, name) are shown once, on
            ' the order side. lblSMaker, lblSHinban and lblSHinbanNm stay hidden, and this branch
            ' never assigns SMAKER, SHINBAN or SHINBANNM.
            Case 0
                lblHMaker.Visible = True
                lblHHinban.Visible = True
                lblHHinbanNm.Visible = True
                lblHKosu.Visible = True
                lblHUKIN.Visible = True
                lblHUKEI.Visible = True
                lblHDenp.Visible = True
                lblHNDate.Visible = True
                lblSKosu.Visible = True
                lblSUkin.Visible = True
                lblSUKEI.Visible = True
                lblSDENP.Visible = True
                ' Amounts are computed in Decimal from the raw columns. For example, HKOSU 3 and
                ' HUKIN 1,200 give HUKEI 3,600. HDKIN with the same quantity gives HDKEI. Every
                ' column read here must be non-null, because CDec, CInt and CStr on DBNull throw.
                decHUkei = CDec(Row_M.Item("HKOSU")) * CDec(Row_M.Item("HUKIN"))
                ' The receipt amount follows the same rule as the order amount. For example, SKOSU
                ' 2 and SUKIN 1,500 give decSUkei 3,000.
                decSUkei = CDec(Row_M.Item("SKOSU")) * CDec(Row_M.Item("SUKIN"))
                ' HDKIN and SDKIN are read only to build these products and are never printed
                ' themselves. For example, HKOSU 3 and HDKIN 700 give an HDKEI of 2,100.
                decHDkei = CDec(Row_M.Item("HKOSU")) * CDec(Row_M.Item("HDKIN"))
                decSDkei = CDec(Row_M.Item("SKOSU")) * CDec(Row_M.Item("SDKIN"))

                ' MNAME, HINBAN and HNAME feed the order-side names here. In TYPE 2 the same three
                ' columns feed the receipt-side names instead.
                Me.Fields("HMAKER").Value = CStr(Row_M.Item("MNAME"))
                Me.Fields("HHINBAN").Value = CStr(Row_M.Item("HINBAN"))
                Me.Fields("HHINBANNM").Value = CStr(Row_M.Item("HNAME"))
                ' CInt rounds half to even, so a unit price of 120.5 prints as 120, while the
                ' amount below is computed from the unrounded 120.5. The printed quantity times
                ' the printed price can then differ from the printed amount. CInt also overflows
                ' above Integer.MaxValue.
                Me.Fields("HKOSU").Value = Format(CInt(Row_M.Item("HKOSU")), "#,##0")
                Me.Fields("HUKIN").Value = Format(CInt(Row_M.Item("HUKIN")), "#,##0")
                ' The "#,##0" mask prints no decimals and inserts group separators, so an amount
                ' of 3600.00 prints as 3,600.
                Me.Fields("HUKEI").Value = Format(decHUkei, "#,##0")
                Me.Fields("HDKEI").Value = Format(decHDkei, "#,##0")
                ' The "#0" mask prints the slip number without grouping, so 12345 stays 12345
                ' rather than 12,345.
                Me.Fields("HDENP").Value = Format(CInt(Row_M.Item("HDENP")), "#0")
                ' HNDATE is held as an 8-digit integer, and the mask splits it 4/2/2, so 12345678
                ' prints as 1234/56/78. Fewer digits are zero-padded on the left; more digits
                ' spill into the leading group.
                Me.Fields("HNDATE").Value = Format(CInt(Row_M.Item("HNDATE")), "0000/00/00")
                ' The receipt side uses the same quantity, price and amount masks as the order
                ' side, and the same slip mask below.
                Me.Fields("SKOSU").Value = Format(CInt(Row_M.Item("SKOSU")), "#,##0")
                Me.Fields("SUKIN").Value = Format(CInt(Row_M.Item("SUKIN")), "#,##0")
                Me.Fields("SUKEI").Value = Format(decSUkei, "#,##0")
                Me.Fields("SDKEI").Value = Format(decSDkei, "#,##0")
                Me.Fields("SDENP").Value = Format(CInt(Row_M.Item("SDENP")), "#0")
            ' Order side only. The receipt-side labels stay hidden after the reset above, and only
            ' the three receipt fields further down are cleared.
            Case 1
                lblHMaker.Visible = True
                lblHHinban.Visible = True
                lblHHinbanNm.Visible = True
                lblHKosu.Visible = True
                lblHUKIN.Visible = True
                lblHUKEI.Visible = True
                lblHDenp.Visible = True
                lblHNDate.Visible = True
                decHUkei = CDec(Row_M.Item("HKOSU")) * CDec(Row_M.Item("HUKIN"))
                decHDkei = CDec(Row_M.Item("HKOSU")) * CDec(Row_M.Item("HDKIN"))
                Me.Fields("HKNAME").Value = CStr(Row_M.Item("HKNAME"))
                Me.Fields("HMAKER").Value = CStr(Row_M.Item("MNAME"))
                Me.Fields("HHINBAN").Value = CStr(Row_M.Item("HINBAN"))
                Me.Fields("HHINBANNM").Value = CStr(Row_M.Item("HNAME"))
                Me.Fields("HKOSU").Value = Format(CInt(Row_M.Item("HKOSU")), "#,##0")
                Me.Fields("HUKIN").Value = Format(CInt(Row_M.Item("HUKIN")), "#,##0")
                Me.Fields("HDKEI").Value = Format(decHDkei, "#,##0")
                Me.Fields("HUKEI").Value = Format(decHUkei, "#,##0")
                Me.Fields("HDENP").Value = Format(CInt(Row_M.Item("HDENP")), "#0")
                Me.Fields("HNDATE").Value = Format(CInt(Row_M.Item("HNDATE")), "0000/00/00")
                ' The receipt-side quantity and amount fields are forced to "0" because nothing
                ' clears them between rows. Otherwise they would still hold the previous row's
                ' values. SUKIN, SDENP and the receipt-side names are not reset and only stay out
                ' of view through the hidden labels.
                Me.Fields("SKOSU").Value = "0"
                Me.Fields("SUKEI").Value = "0"
                Me.Fields("SDKEI").Value = "0"
            ' Receipt side only. The receipt-side names, quantity, price, amount and slip number
            ' are shown. HUKIN, HDENP and HNDATE are neither shown nor reset in this branch.
            Case 2
                lblSMaker.Visible = True
                lblSHinban.Visible = True
                lblSHinbanNm.Visible = True
                lblSKosu.Visible = True
                lblSUkin.Visible = True
                lblSUKEI.Visible = True
                lblSDENP.Visible = True
                decSUkei = CDec(Row_M.Item("SKOSU")) * CDec(Row_M.Item("SUKIN"))
                decSDkei = CDec(Row_M.Item("SKOSU")) * CDec(Row_M.Item("SDKIN"))
                ' HHINBAN and HHINBANNM are filled even though their labels stay hidden for TYPE
                ' 2. Detail_Format builds the bookmark from lblHHinban and lblHHinbanNm, so the
                ' product code still appears in the bookmark.
                Me.Fields("HHINBAN").Value = CStr(Row_M.Item("HINBAN"))
                Me.Fields("HHINBANNM").Value = CStr(Row_M.Item("HNAME"))
                Me.Fields("HKNAME").Value = CStr(Row_M.Item("HKNAME"))
                ' The receipt-side names read the same MNAME, HINBAN and HNAME columns as the
                ' order side. Each row carries one product, and TYPE only decides on which side it
                ' prints.
                Me.Fields("SMAKER").Value = CStr(Row_M.Item("MNAME"))
                Me.Fields("SHINBAN").Value = CStr(Row_M.Item("HINBAN"))
                Me.Fields("SHINBANNM").Value = CStr(Row_M.Item("HNAME"))
                Me.Fields("SKOSU").Value = Format(CInt(Row_M.Item("SKOSU")), "#,##0")
                Me.Fields("SUKIN").Value = Format(CInt(Row_M.Item("SUKIN")), "#,##0")
                Me.Fields("SUKEI").Value = Format(decSUkei, "#,##0")
                Me.Fields("SDKEI").Value = Format(decSDkei, "#,##0")
                Me.Fields("SDENP").Value = Format(CInt(Row_M.Item("SDENP")), "#0")

                ' Mirror of TYPE 1: the order-side quantity and amounts are zeroed so values from
                ' an earlier row cannot carry into this one.
                Me.Fields("HKOSU").Value = "0"
                Me.Fields("HUKEI").Value = "0"
                Me.Fields("HDKEI").Value = "0"
        End Select

        'パラメータフォーム進捗用
        mintI = mintI + 1
        ' Progress is the number of rows fetched so far against mintDetailMax, which
        ' DataInitialize placed in slot 0. For example, after the 5th row of 20, slot 1 holds 5.
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = mintI
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
        ' EOF False tells the engine that this call produced a row and that FetchData should be
        ' called again.
        eArgs.EOF = False

    End Sub


#Region " 明細部の背景色"

    ''' <summary>
    ''' Every detail row adds a bookmark. The backslash-separated path nests each product entry
    ''' under its category entry, so the category and product labels must hold their values at
    ''' format time.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        'ﾌﾞｯｸマーク
        Me.Detail.AddBookmark("\品番区分：" & lblHinkubn.Text & "(" & lblHKName.Text & ")\品番：" & lblHHinban.Text & "(" & lblHHinbanNm.Text & ")")

        '２行おきにシマシマ背景色を付加する
        If mintDetailCnt Mod 2 = 0 Then
            ' Detail is one section reused for every row, and its BackColor stays as last assigned
            ' until something changes it.
            Me.Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            ' Assigning Nothing gives the default Color, which clears the grey left by the
            ' previous row. Without this branch, every row after the first grey one would stay
            ' grey.
            Me.Detail.BackColor = Nothing
        End If
        ' The count is raised after the test, so at test time it equals the number of rows already
        ' formatted.
        mintDetailCnt = mintDetailCnt + 1

    End Sub

#End Region

#Region " 品種区分"

    ''' <summary>
    ''' Category footer. It adds the order and receipt amount totals and divides the HDKEI/SDKEI
    ''' totals by them. For example, SHUKEI 3,000 + SSUKEI 1,000 = 4,000, and SHDKEI 1,800 + SSDKEI
    ''' 600 = 2,400, giving a ratio of 0.6 (a fraction, not multiplied by 100).
    ''' </summary>
    Private Sub GF_HINKUBN_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GF_HINKUBN.Format

        ' Both sums are Decimal, so the division below is exact decimal division rather than
        ' floating point. For example, 2,400 / 4,000 gives exactly 0.6.
        Dim decSumUKEI As Decimal
        Dim decSumDKEI As Decimal

        ' Reads the footer totals back from their display text, so that text must convert with
        ' CDec. Empty or non-numeric text throws here.
        decSumUKEI = CDec(txtSHUKEI.Text) + CDec(txtSSUKEI.Text)
        decSumDKEI = CDec(txtSHDKEI.Text) + CDec(txtSSDKEI.Text)
        Dim decRitu As Decimal
        ' A category whose amount totals sum to zero would otherwise raise a divide-by-zero, so
        ' its ratio prints as 0.
        If decSumUKEI = 0 Then
            ' A printed ratio of 0 can mean that the amounts sum to zero or that the Dkei totals
            ' sum to zero; the two cases print alike.
            decRitu = 0
        Else
            ' Only an exact zero total is guarded. A negative total still divides, so 2,400 /
            ' -4,000 gives -0.6.
            decRitu = decSumDKEI / decSumUKEI
        End If
        txtUkei.Value = decSumUKEI
        txtRitu.Value = decRitu

        strHinban_Bak = ""
        intHinban = 0

    End Sub

#End Region

#Region " 品種区分"

    Private Sub GH_HINKUBN_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GH_HINKUBN.Format

    End Sub

#End Region

    ''' <summary>
    ''' Builds the header's filter list from the range dialog, sorted by each item's POSY. It then
    ''' sets the radio-option labels and the column captions.
    ''' </summary>
    Private Sub sub検索条件設定処理()

        '-----------------------------------------------
        ' * タイトル　はｿｰﾄして表示
        '-----------------------------------------------

        Dim intJ As Integer
        ' After Sub検索条件格納, intJ is the index of the last row added: -1 when no filter was chosen,
        ' 0 for one row, and so on.
        Dim dtbTitle As New DataTable

        ' Ascending by POSY, the vertical position given for each item in gudt項目Data.
        Dim strSort As String = " POSY "

        'データテーブル設定
        '項目,的,開始,的,終了
        Call subdtbTitle_New_Set(dtbTitle)

        'インクリメント
        intJ = -1

        '検索条件格納
        Call Sub検索条件格納(dtbTitle, intJ)

        ''検索条件設定
        Dim NewTable As DataTable

        'オブジェクトがタイトル部のすべてのTableRow を表すTableRowCollectionから、
        'タイトル[ POSY ]でソートするためのＴＶ生成
        Dim dsData As DataView = dtbTitle.DefaultView
        '元と同じ構造のテーブルを生成、新しいテーブルにも項目を追加
        NewTable = dtbTitle.Clone()
        'タイトル[ POSY ]でソート
        dsData.Sort = strSort

        'プリント順でテーブル作成
        Dim DRV As DataRowView       '定義　
        ' The sort lives only in the DataView; Rows(n) on the original table still follows
        ' insertion order. Copying the rows through the view into a clone is what lets Sub検索条件設定
        ' read them by position in POSY order.
        For Each DRV In dsData
            ' ImportRow copies each row into NewTable, so the copies do not belong to dtbTitle.
            ' Clearing dtbTitle on the following lines does not remove them from NewTable.
            NewTable.ImportRow(DRV.Row)
        Next
        dtbTitle.Clear()
        ' From here dtbTitle refers to the sorted copy, and Rows(0) is the item with the smallest
        ' POSY. Because POSY is an Int32 column, values inserted as 30, 10, 20 come out as 10, 20,
        ' 30.
        dtbTitle = NewTable

        '各々表示
        Call Sub検索条件設定(dtbTitle, intJ)

        'タイトル解放
        dtbTitle = Nothing

        ''ラジオボックス内容
        Dim intI As Integer
        ' Option group 2 goes to lbl11 and group 1 to lbl12, so the indices are crossed against
        ' the label numbers. Only a flag of 1 shows the label. A type outside 1 to 8 leaves the
        ' label visible with whatever text the layout gives it.
        intI = 2
        ' All three option groups follow the same steps: the flag must be exactly 1, and the
        ' matching gintRbn*_Type picks one of eight mstrchkNm captions. For example, flag 1 with
        ' type 3 prints the group name, two spaces, then mstrchkNm3.
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            lbl11.Visible = True
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm8
            End Select
        End If
        intI = 1
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm8
            End Select
        End If
        ' Group 3 is the only one whose array index matches its label number: lbl13 with
        ' gintRbn3_Type.
        intI = 3
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intI).mstrchkNm8
            End Select
        End If
        ''ヘッダー

        intI = 1

        ' Captions come from header set 1. Each label lblH1nn takes mstrHeaderNm(nn - 99): lblH100
        ' takes Nm1 and lblH115 takes Nm16. Nm9 is not used, because lblH108 is chosen by
        ' gintType_S below.
        lblH100.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1
        lblH101.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2
        lblH102.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3
        lblH103.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4
        lblH104.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5
        lblH105.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH106.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH107.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        ' When gintType_S is 0, the date column is headed as the input date (投入日); any other value
        ' heads it as the finish date (仕上日).
        If gintType_S = 0 Then
            lblH108.Text = "投入日"
        Else
            lblH108.Text = "仕上日"
        End If
        lblH109.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10
        lblH110.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11
        lblH111.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12
        lblH112.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13
        lblH113.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14
        lblH114.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15
        lblH115.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16

    End Sub

#Region "  タイトル　テーブル設定 "

    ''' <summary>
    ''' Defines the filter-row schema. The defaults give an empty To and a TOFLAG of 0 to any row
    ''' whose branch does not set them, so such rows print only the From value.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)

        '項目,的,開始,的,終了
        dtbtitle.Clear()
        ' These columns are added to a table that must not already have them. The Clear before
        ' this removes rows only, so running the routine twice on one table would throw at the
        ' first duplicate column name. NAME, FROM and To hold display text, POSY orders the rows
        ' and TOFLAG decides whether To is shown.
        dtbtitle.Columns.Add("NAME", GetType(System.String))
        ' POSY is Int32, so the later sort is numeric: 9 comes before 10, where a string column
        ' would put "10" first.
        dtbtitle.Columns.Add("POSY", GetType(System.Int32))
        dtbtitle.Columns.Add("FROM", GetType(System.String))
        ' The column is named "To", but the rows write "TO". DataColumnCollection falls back to a
        ' case-insensitive match when there is no exact one, so both refer to this column. A
        ' second column differing only in case would make the lookup ambiguous and throw.
        dtbtitle.Columns.Add("To", GetType(System.String))
        ' TOFLAG is Int32 with a default of 0, so the CInt in Sub検索条件設定 never meets a DBNull.
        dtbtitle.Columns.Add("TOFLAG", GetType(System.Int32))

        ' Defaults take effect through NewRow, and every row in Sub検索条件格納 is built that way. Unset
        ' columns therefore hold these defaults rather than DBNull, and the CStr and CInt reads in
        ' Sub検索条件設定 do not throw on them.
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

#End Region

#Region "   検索条件 格納 "
    ''' <summary>
    ''' Adds one row per active dialog item, in item order, and increments intJ for each row. The
    ''' loop covers items 1 to 20. Asterisks are stripped from item names before printing.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        Dim dtrTitle As DataRow

        ' Members starting with a dot resolve against the dialog form gFrmプリント範囲 through With. The
        ' text boxes below are named in full on the same object, so both forms of reference reach
        ' the same form.
        With gFrmプリント範囲
            Dim intI As Integer
            For intI = 1 To 20

                Select Case intI
                    Case 1
                        ' The store row appears when the item flag is 1 or when a fixed store
                        ' (gintIni処理店舗 other than 99999) is in force. A range end is printed only
                        ' in the 99999 case; otherwise only the From store shows.
                        If .gudt項目Data(intI).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            intJ = intJ + 1
                            ' NewRow fills the column defaults, but the row joins the table only
                            ' at Rows.Add. Every block raises intJ next to its own Rows.Add, so
                            ' intJ always equals the index of the last row added.
                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            ' Replace drops every asterisk anywhere in the name, not just leading
                            ' ones, so a name such as "*A*B" prints as "AB".
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            ' The From text is copied as typed in the dialog, with no formatting
                            ' or validation.
                            dtrTitle("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                dtrTitle("TO") = gFrmプリント範囲.txt店舗To.Text
                                dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                        ' Flags 10 and 11 print the fixed text 自由選択 (free selection) with no
                        ' range. With a fixed store and flag 10 or 11, both this row and the row
                        ' above are added for the same item.
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then

                            ' With a fixed store and flag 10 or 11, the store item yields two rows
                            ' with the same POSY. They take two header slots, one showing the From
                            ' store and one showing the fixed text.
                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = "自由選択"
                            dtrTitle("TO") = ""
                            dtrTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    Case 2
                        ' The year-month row depends on the dialog label being visible, not on the
                        ' item flag.
                        If gFrmプリント範囲.lbl年月.Visible = True Then
                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt年月From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt年月To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 3
                        ' Unlike the store item, this one needs the item's own flag to be exactly
                        ' 1 before any row is added.
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' With the To box hidden, TO and TOFLAG keep their defaults, so only
                            ' the From date is printed.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                dtrTitle("TO") = gFrmプリント範囲.txt日付To.Text
                                dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 4
                        ' From item 4 on, each case follows one pattern. A flag of exactly 1 adds
                        ' one row holding the dialog's From and To texts and the item's own
                        ' TOFLAG. Any other flag adds nothing, unless the case also has a branch
                        ' for 10 or 11.
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt大分類From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt大分類To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If

                    Case 5
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt分類From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt分類To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag

                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    ' Items 1, 6, 7, 8 and 19 accept flag 10 or 11 as a free-selection row. A flag
                    ' cannot be both 1 and 10, so for item 6 at most one of its two blocks adds a
                    ' row.
                    Case 6
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt部門From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt部門To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = "自由選択"
                            dtrTitle("TO") = ""
                            dtrTitle("TOFLAG") = 0

                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 7
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt仕入先To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = "自由選択"
                            dtrTitle("TO") = ""
                            dtrTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    Case 8
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            dtrTitle("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = "自由選択"
                            dtrTitle("TO") = ""
                            dtrTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    ' Item 9 has no free-selection branch, so a flag of 10 or 11 on this item adds
                    ' no row at all.
                    Case 9
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt商品From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt商品To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    ' Items 9 to 18 and 20 each read their own pair of From and To boxes; only the
                    ' box names differ between these cases.
                    Case 10
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt得意先From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt得意先To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If

                    Case 11
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt担当者From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt担当者To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 12
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            dtrTitle("TO") = gFrmプリント範囲.txtクラスTo.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 13
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt委託From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt委託To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    Case 14
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            dtrTitle("TO") = gFrmプリント範囲.txtレポートTo.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    Case 15
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            dtrTitle("TO") = gFrmプリント範囲.txtレジTo.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    Case 16
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            ' txt品番to differs in case from the other To boxes. Visual Basic
                            ' identifiers are not case-sensitive, so it resolves to the member of
                            ' that name however it is written.
                            dtrTitle("FROM") = gFrmプリント範囲.txt品番From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt品番to.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 17
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            dtrTitle("TO") = gFrmプリント範囲.txtカラーTo.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    Case 18
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            dtrTitle("TO") = gFrmプリント範囲.txtサイズTo.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                    ' Item 19 is the last item with a free-selection branch, and it follows the
                    ' same two-block pattern as items 6, 7 and 8.
                    Case 19
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt季節From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt季節To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)

                        End If
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then

                            intJ = intJ + 1
                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = "自由選択"
                            dtrTitle("TO") = ""
                            dtrTitle("TOFLAG") = 0

                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 20
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt年月日From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt年月日To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 21
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt年月日２To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 22
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt年月日３To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                    Case 23
                        If .gudt項目Data(intI).mintFlag = 1 Then

                            intJ = intJ + 1

                            dtrTitle = dtbTitle.NewRow
                            dtrTitle("POSY") = .gudt項目Data(intI).mintPosY
                            dtrTitle("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            dtrTitle("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            dtrTitle("TO") = gFrmプリント範囲.txt年月日４To.Text
                            dtrTitle("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(dtrTitle)
                        End If
                End Select
            Next
        End With

    End Sub
#End Region

#Region "  検索条件設定 "
    ''' <summary>
    ''' Shows the sorted rows in header slots lbl1 to lbl10 by position. intmax is the last row
    ''' index, so -1 shows nothing. Rows beyond the tenth match no Case and are not printed.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)

        ' intBase is the row position in the sorted table, and it is also the header slot number
        ' minus one.
        Dim intBase As Integer = 0
        Dim dtrTitle As DataRow           'データロウ

        ' intmax arrives as the intJ from Sub検索条件格納, which equals the row count minus one, so
        ' Rows(intBase) stays in range. An intmax of -1 runs no iterations.
        For intBase = 0 To intmax
            dtrTitle = dtbTitle.Rows(intBase)
            Select Case intBase
                Case 0
                    ' Only a TOFLAG of 1 shows the separator (Kara) and the To value; other values
                    ' leave them as the layout has them.
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        ' The To text is the dialog value captured when the row was built; it is
                        ' not read again from the form here.
                        lbl1To.Text = CStr(dtrTitle("TO"))
                    End If
                    ' The name and From labels are shown for every row that reaches a slot,
                    ' whatever its TOFLAG.
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    ' NAME already had its asterisks removed in Sub検索条件格納, so it is printed as
                    ' stored.
                    lbl1.Text = CStr(dtrTitle("NAME"))
                    lbl1From.Text = CStr(dtrTitle("FROM"))
                ' Slot 2 takes the row with the second-smallest POSY, and the same steps repeat
                ' for each later slot up to slot 10.
                Case 1
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = CStr(dtrTitle("NAME"))
                    lbl2From.Text = CStr(dtrTitle("FROM"))
                Case 2
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = CStr(dtrTitle("NAME"))
                    lbl3From.Text = CStr(dtrTitle("FROM"))
                ' Slot 4 uses its controls by name, so their order in the layout (lbl4Kara before
                ' lbl3Kara) has no effect here.
                Case 3
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = CStr(dtrTitle("NAME"))
                    lbl4From.Text = CStr(dtrTitle("FROM"))
                Case 4
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = CStr(dtrTitle("NAME"))
                    lbl5From.Text = CStr(dtrTitle("FROM"))
                Case 5
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = CStr(dtrTitle("NAME"))
                    lbl6From.Text = CStr(dtrTitle("FROM"))
                Case 6
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = CStr(dtrTitle("NAME"))
                    lbl7From.Text = CStr(dtrTitle("FROM"))
                Case 7
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = CStr(dtrTitle("NAME"))
                    lbl8From.Text = CStr(dtrTitle("FROM"))
                Case 8
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = CStr(dtrTitle("NAME"))
                    lbl9From.Text = CStr(dtrTitle("FROM"))
                Case 9
                    If CInt(dtrTitle("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = CStr(dtrTitle("TO"))
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = CStr(dtrTitle("NAME"))
                    lbl10From.Text = CStr(dtrTitle("FROM"))
            End Select
        Next

    End Sub
#End Region


End Class
