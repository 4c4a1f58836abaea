' Lines up order records against purchase records by class, maker and item code, using this form
' as the host behind the print-range form gFrmプリント範囲. Load opens or reuses the database connection
' and hands it, with gobjCommDB, to the helper objects. It then copies the saved settings into
' globals and parses the comma-separated screen definition XML into the item, check box, radio and
' header tables. Shown connects the print-range form's events to the handlers here, sets up its
' header and function keys, and blocks in ShowDialog until that form closes. A function key in Out
' checks the input and fetches orders (this month and optionally last month) and purchases through
' gFrmモニター明細 into gdtbSub_H and gdtbSub_S; both are sorted and merged into gdtbMain, which goes to
' preview, print, PDF or CSV. FormClosed writes settings back and releases the shared objects.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO 'serialaize・deserialaizeに必要
Imports System.Text

''' <summary>
''' Host form for the order-progress report: Main runs it, and from Shown it opens the print-range
''' form modally and serves that form's events. The tables and settings it fills (gdtbMain,
''' gdtbSub_H, gdtbSub_S, the gudt arrays and the gstrIni/gintIni values) are declared outside this
''' class and shared with other code.
''' </summary>
Public Class mFrmSK5033

#Region "コントロール・変数定義"

    ''' <summary>
    ''' Entry point marked STAThread, as Windows Forms dialogs need a single-threaded apartment;
    ''' Application.Run returns when this form closes, which Shown does itself once the print-range
    ''' dialog returns.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New mFrmSK5033())
    End Sub

    ''' <summary>
    ''' True only when Load opened the connection itself; FormClosed closes the connection only in
    ''' that case, so a connection that was already open is left open.
    ''' </summary>
    Private mblnDBOpen As Boolean                 'DBオープン処理開始

    '''''<summary>GID用定義</summary>
    '''''<remarks>複雑な表現が必要になると使用する</remarks>
    Private mstr画面定義_File As String = "\INI\SK5033_発注進行表.xml"
    ''' <summary>
    ''' Full path of the screen definition: the startup folder followed by the relative path in
    ''' mstr画面定義_File. It is set in subXml_画面定義_Read before subXML_NoFile writes to it, so that
    ''' order must be kept.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' Used for both reading and writing, so the defaults written by subXML_NoFile read back
    ''' unchanged on the next start.
    ''' </summary>
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Raw definition records as read from the file or defaulted. It is public because Shown reads
    ''' Xmlプリンター from it for the header; the parsed values live in the gudt arrays, not here.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' Serializer for XmlData. Each structure member becomes an element of the same name, so
    ''' renaming a member changes which element is read and written.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Each member holds one comma-separated record read by position from piece 1 on. Piece 0 is a
    ''' placeholder that every parser skips, so the full-width space before it in the radio records
    ''' has no effect.
    ''' </summary>
    Public Structure XmlData
        ''' <summary>
        ''' Column legend for the item records; no parser reads it.
        ''' </summary>
        Dim Xml名称 As String
        ''' <summary>
        ''' Item 0. Its Memo1 piece becomes gHeaderTitle, the title used for the header, the window
        ''' caption and the CSV and PDF file names.
        ''' </summary>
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
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xml年月日５ As String
        ''' <summary>
        ''' Check box groups 1 and 2, laid out as the legend in subXML_NoFile describes and parsed
        ''' by subチェックボックス定義変換処理.
        ''' </summary>
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        ''' <summary>
        ''' Radio groups 1 to 3 use the same layout as the check boxes and are parsed into slots 1
        ''' to 3 by subラジオボックス定義変換処理.
        ''' </summary>
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        ''' <summary>
        ''' Report header rows A to D, parsed into slots 1 to 4 of gudt帳票ヘッダー項目Data; the CSV column
        ''' title row reads slot 1.
        ''' </summary>
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        ''' <summary>
        ''' Printer name, blank by default. When it is not blank, Shown puts it into header slot 11;
        ''' subXml_to_項目Data copies it into gstrPrinterNm in every case.
        ''' </summary>
        Dim Xmlプリンター As String
    End Structure

    ''' <summary>
    ''' Row count that Out tests before preview, print, PDF or CSV. The fetch routines add the
    ''' monitor output counts to it, and Fncデータ取得実行 then replaces that sum with the merged gdtbMain
    ''' count.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0            '件数取得
    Private mdecRec_Cnt_M As Decimal = 0            '明細1の件数取得
    Private mdecRec_Cnt_T As Decimal = 0            '明細2の件数取得

    Private mTxtBox As NnsTextBox.NnsTextBox '備品コードテキストボックス
    Private mintTag As Integer
    Private mstrCommand As String

    ''' <summary>
    ''' Item number of the last focus event handled by gFrmプリント範囲_Got. Because it starts at 105, a
    ''' first focus on item 105 counts as no change and does not call Sub季節自由選択.
    ''' </summary>
    Private mintBakGot_e As Integer = 105 '前回項目No(初期値は開始項目)
    ''' <summary>
    ''' Each of these three flags lets its free-selection call in gFrmプリント範囲_Got run at most once
    ''' per run.
    ''' </summary>
    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

#End Region

#Region "イベントプロシージャ"

    ''' <summary>
    ''' Writes the operator, level and last CSV folder into the shared settings, then psb共通終了 saves
    ''' them; this has to happen before gobjCommDB is cleared below. The connection is closed only
    ''' if Load opened it, and the shared helper objects and forms are released.
    ''' </summary>
    Private Sub mFrmSK5033_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'xml値に変更があればＳＥＴする
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' The operator is stored as five digits, e.g. 42 becomes 00042, and the level as one
        ' digit. Out (key 1) copies the operator back from the print-range form before closing, so
        ' a change made there is saved here.
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        'Xmlファイルへ書き込みのため
        gobjCommDB.psb共通終了() 'xmlファイルへ書込む時に必要です
        ' Closed only when this form opened it; a connection that Load found already open stays
        ' open.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' Released last. gFrmプリント範囲_Lost tests for Nothing, so a focus event that arrives after
        ' this point exits early.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjHinban = Nothing
        gFrmMs_Get = Nothing
        gFrmモニター明細 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub

    ''' <summary>
    ''' Startup sequence. pfc共通開始 must succeed before the connection step, and either failure shows
    ''' a message and stops the program with End. The connection and gobjCommDB are handed to every
    ''' helper, the saved settings go into globals, and the command line and screen definition are
    ''' read. The company's system record then supplies the period start and closing day, and the
    ''' three work DataTables get their columns.
    ''' </summary>
    Private Sub mFrmSK5033_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The version text appears later in header slot 2, set in Shown.
        gstrVER = "Ver " + Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        With gobjCommDB
            .mstrPATH = gstrAPL_PATH
            ' End stops the process at once without raising FormClosed, so nothing is written back
            ' after a failed start.
            If .pfc共通開始() = False Then
                MsgBox("プログラム開始できませんでした。強制終了いたします。")
                End
            End If

            ' If the connection visible here as mcnnMate is closed, gobjCommDB opens a new one,
            ' which is stored back and marked as owned through mblnDBOpen. Otherwise the open
            ' connection is given to gobjCommDB and reused.
            If mcnnMate.State = ConnectionState.Closed Then
                If .pfcDBOpen = False Then
                    MsgBox("データベースに接続できませんでした。強制終了いたします。")
                    End
                End If
                mcnnMate = .mcnnMate
                mblnDBOpen = True 'DBオープン処理実行
            Else
                .mcnnMate = mcnnMate
                mblnDBOpen = False 'DBオープン処理実行無し
            End If

            ' Every helper object and form gets the same connection, so all queries in this run go
            ' through it.
            gobjTenpo.mcnnMate = .mcnnMate
            gobjDbnri.mcnnMate = .mcnnMate
            gobjBunri.mcnnMate = .mcnnMate
            gobjBumon.mcnnMate = .mcnnMate
            gobjTanto.mcnnMate = .mcnnMate
            gobjSiire.mcnnMate = .mcnnMate
            gobjMaker.mcnnMate = .mcnnMate
            gobjSyohn.mcnnMate = .mcnnMate
            gobjKmf.mcnnMate = .mcnnMate
            gobjClass.mcnnMate = .mcnnMate
            gobjHinban.mcnnMate = .mcnnMate
            gobjRegmf.mcnnMate = .mcnnMate
            gobjSystm.mcnnMate = .mcnnMate

            gFrmMs_Get.mcnnMate = .mcnnMate
            gFrmモニター明細.gcnnMate = .mcnnMate
            gFrmプリント範囲.mcnnMate = .mcnnMate

            ' The helpers also get the same gobjCommDB instance that holds the settings and
            ' messages used here.
            gobjTenpo.mobjcommDB = gobjCommDB
            gobjDbnri.mobjcommDB = gobjCommDB
            gobjBunri.mobjcommDB = gobjCommDB
            gobjBumon.mobjcommDB = gobjCommDB
            gobjTanto.mobjcommDB = gobjCommDB
            gobjSiire.mobjcommDB = gobjCommDB
            gobjMaker.mobjcommDB = gobjCommDB
            gobjRegmf.mobjcommDB = gobjCommDB
            gobjSystm.mobjcommDB = gobjCommDB
            gobjSyohn.mobjcommDB = gobjCommDB
            gobjKmf.mobjcommDB = gobjCommDB
            gobjClass.mobjcommDB = gobjCommDB
            gobjHinban.mobjcommDB = gobjCommDB

            gFrmプリント範囲.gobjCommDB = gobjCommDB

            ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, which become the start date
            ' and time globals.
            .pfcGetSysdate()    '日付取得※必要な場合のみコール

            gintSTART_Date = .mintSYSDATE
            gintSTART_Time = .mintSYSDATE_Time

        End With


        ' Copies each saved setting into a global. Later code reads only the globals, and
        ' FormClosed writes back only the operator, level and last CSV folder.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック '修正変更有無によるプリント有無
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        ' The command line has to be captured before the definition is read, because
        ' subXml_to_項目Data ends by splitting it into gudtCommandData.
        mstrCommand = Command()
        Call subXml_画面定義_Read()             '初期情報が不明のときにコントロールのサイズを取得するときに必要
        ' Reads the system record for the configured company; slot 0 is cleared first so no
        ' earlier values remain.
        gobjSystm.subシステム_Clear_All() 'その他テーブルClear
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社 '初期会社をセット
        gobjSystm.fncシステム_get() 'その他データを取得

        ' Period start and closing day, passed to gobj日付管理 when Sub日付範囲取得 works out the month
        ' ranges.
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        '開始情報の取得 
        Call subMain_MDataTable_Set()
        ' Together with the call above, this builds the columns and keys of gdtbMain, gdtbSub_H
        ' and gdtbSub_S. They are built only here, since adding an existing column name again
        ' throws.
        Call subSUB_H_DataTable_Set()
        Call subSUB_S_DataTable_Set()
    End Sub

    '''''''' <summary>
    '''''''' Formサイズ実処理(サイズ確定後にコールされる)
    '''''''' </summary>
    '''''''' <param name="sender"></param>
    '''''''' <param name="e"></param>
    '''''''' <remarks>コントロールセット後段階</remarks>
    Private Sub FrmSK5033_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim intI As Integer


        ' All print-range form setup happens after this form is shown. ShowDialog at the end
        ' blocks until that form closes, and this form then closes itself, which ends
        ' Application.Run.
        With gFrmプリント範囲

            '= 1.イベント -----------------------------------------------------------------
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            ' Routes the print-range form's events to the handlers in this class: its own shown
            ' and redisplay events, function keys (Out), focus changes, text input, and radio and
            ' check box changes.
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg

            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            ' The print-range form receives the same relative definition path.
            .mstr画面定義_File = Me.mstr画面定義_File

            ' After each ReDim, the assignment replaces the form's array with the global array
            ' object itself. Both sides then share one array, so a change made through either is
            ' seen by the other.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' Title from the Memo1 piece of the title record, with trailing spaces removed.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

            ' The caption is the program ID plus the title with half-width and full-width spaces
            ' removed; e.g. the default title 発 注 進 行 明 細 表 becomes 発注進行明細表.
            .Text = gstrPGMID + Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            'ヘッダー・フッター
            Call .CntHP.mcntHP_Init()

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' Header slot 11 is set only when the definition names a printer.
            If Len(Me.mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = Me.mXml画面定義.Xmlプリンター
            End If
            Call .CntHP.mcntHP_Disp()

            ' Fkeyセットボタン
            Call .CntFP.mcntFP_Init()

            ' Each block sets one function key slot: enabled flag, key label, button text and
            ' colours. Out handles the slot numbers 1, 5, 6, 7, 8, 12 and 17 set up here.
            .CntFP.mcntFPintF_FUNC(0) = True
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

            .CntFP.mcntFPintF_FUNC(9) = True
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(12) = False
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "詳細実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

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

            ' Copies the enabled flags of slots 1 to 24 into Fkey. The explicit Fkey settings
            ' further down then override some of them: F3 ends enabled although its flag is False,
            ' F9 ends disabled although its flag is True, and slots 13 and 17 end enabled.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next

            ' Mode 1 is used after key settings change. Elsewhere, mode 5 follows a change of the
            ' message text and mode 6 a change of the progress values.
            Call .CntFP.cntsubFP_Disp(1)

            ' Starts with no pending cancel, so the first lost-focus event is handled normally.
            .mblnChk_Cancel = False

            ' Redraws the operator with leading zeros, e.g. 42 as 00042 instead of 42.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(9) = False
            .Fkey(12) = False
            .Fkey(13) = True
            .Fkey(17) = True
            ' Applies the final Fkey flags.
            .subFkey_Function()

            '============================================
            ' Form起動時引数指定
            '============================================
            Call subCommand_処理()

            ';初期売価率自由設定
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            ' Radio groups 1 and 2 start with the check flag of their first entry set; because the
            ' array is shared, the global copy changes too.
            .gudtラジオボックス項目Data(2).mblnchkNm1_Chk = True

            ' Blocks here until the print-range form closes, which F1 in Out does.
            .ShowDialog()
            ' Mono does not close a disabled form.
            Me.Enabled = True
            Me.Close()
        End With
    End Sub

    ''' <summary>
    ''' Derives gint処理タイプ from the first command line piece. A blank piece gives 0; otherwise Val
    ''' reads the leading number and CInt rounds it, e.g. "2" gives 2, "3x" gives 3 and "x" gives 0.
    ''' </summary>
    Private Sub subCommand_処理()
        '処理タイプ = 0 or 1 or 2 or 3
        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrCommand))
        End If

    End Sub

#End Region

#Region "コンストラクタ・デストラクタ等・サブルーチン(Formの初期化)"
    ''' <summary>
    ''' Designer constructor; InitializeComponent must run before any control is used.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reads the screen definition from the application folder, always as Shift_JIS. A missing file
    ''' is replaced by the defaults and then parsed. A failure to read or parse shows message 90 and
    ''' ends the program, like the other start failures in Load.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        Dim xoReader As StreamReader

        ' The relative path starts with a backslash, so it joins the startup folder directly.
        mstrXml画面定義_File = gstrAPL_PATH + Me.mstr画面定義_File
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            xoReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                Me.mXml画面定義 = DirectCast(serializer.Deserialize(xoReader), XmlData)
                xoReader.Close()
                ' Parsing runs inside the Try, so a malformed field also ends in message 90 and
                ' End.
                Call subXml_to_項目Data()
            Catch err As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                xoReader.Close()
                End
            End Try
        Else
            ' Without a file, the defaults are written out first and then parsed. This branch lies
            ' outside the Try, so an exception here does not become message 90.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If

    End Sub

    ''' <summary>
    ''' Fills every XmlData member with the built-in default records and writes them to the
    ''' definition path, so later starts read the file instead. The StreamWriter needs the INI
    ''' folder to exist.
    ''' </summary>
    Private Sub subXML_NoFile()
        Dim xoWriter As StreamWriter

        ' Legend naming the item pieces by position (1 Name, 2 Flag, 3 Key, up to 18 Meno2);
        ' sub各項目定義変換処理 reads the same positions.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' Title record: Flag 1, with the report title in Memo1.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,発 注 進 行 明 細 表                                       ,                  ,"
        ' Store record, Flag 10. A flag of 10 or 11 makes sub集計明細_共通項目作成 use the free store
        ' selection instead of the From/To range, and any flag other than 1 makes ToTxtFlag read
        ' as 0. With processing store 99999, Disp_New_Go then opens the free store selection.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0010,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0160,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000007,00000000,レポート開始日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        ' Item 6, Flag 1 with ToTxtFlag 0, so its filter uses the From value for both ends: From
        ' 12 gives 12 to 12.
        mXml画面定義.Xml部門 = "Dummy,アイテム*:     ,0001,006,0220,0210,0003,0001,0005,00001,0000,部門                  ,000000000,0000000000000,0000000009999,0000000004,00000001,アイテムを設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*: ,0000,008,0220,0265,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        ' Rank record: InitFrom 70 and InitTo 90, converted to Long.
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　累積構成比(Ａランク)　　　　　累積構成比(Ｂランク)    ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0520,0000,0000,0999,00001,0001,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' Item 16: InitFrom is blank and InitTo is alphanumeric, which is why sub各項目定義変換処理 keeps
        ' both ends of item 16 as text instead of applying CLng.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0315,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        ' Season record, item 19, Flag 10, so sub集計明細_共通項目作成 takes the free season selection.
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0010,021,0220,0260,0004,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  基準日付*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000000,0000000000000,0000099999999,0000000008,00000000,基準日付を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,001,0220,0436,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0310,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日５ = "Dummy,年月日５*: ,0000,001,0220,0360,0000,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        'Flag,Key,PosX ,PosY, height,width,iniCheck,ckX,  ckY, memo1 Nm1 ,Nm2,, ,Nm3                ,Nm4   ,Nm5      ,Nm6              ,Nm7                     Nm8      ,
        mXml画面定義.Xmlチェック1 = "Dummy,0,プリント店舗,220,430,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        ' Check box records follow the legend above: flag, group name, position and size, then
        ' eight entries of flag, X, Y and caption. Every entry, including the box3 to box8 ones,
        ' needs its four pieces because the parser reads up to piece 38.
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        ' Group 1 offers 対象外 and 対象; group 2 offers 投入予定日 and 製品上がり.
        mXml画面定義.Xmlラジオ1 = "　Dummy,1,前月発注残　,220,370,590,062,1,152,024,対象外    ,1,388,024,対象    　,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,1,発注対象　  ,220,440,590,062,1,152,024,投入予定日,1,388,024,製品上がり,0,040,120,月　次  ,0,040,160,４半期  ,0,040,200,年　次  ,0,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,0,040,055,売上額  ,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        ' Header A supplies the CSV column titles. Its piece 9 (納入日) is replaced in the CSV by 投入日
        ' or 仕上日, depending on gintType_S.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,品番区分,ブランド,品番,品番名称,数量,単価,金額,伝票番号,納入日,ブランド,品番,品番名称,数量,単価,金額,伝票番号,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,ｱｲﾃﾑ,ｱｲﾃﾑ名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,分類小計,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' Blank printer, so Shown leaves header slot 11 alone.
        mXml画面定義.Xmlプリンター = ""

        ' False opens the file for overwrite. The writer is closed before the in-memory values are
        ' parsed.
        xoWriter = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(xoWriter, mXml画面定義)
        xoWriter.Close()

    End Sub

    ''' <summary>
    ''' Splits each record on commas and stores it by position: items 0 to 24, check box groups 1
    ''' and 2, radio groups 1 to 3, headers 1 to 4, the printer name and finally the command line. A
    ''' record with too few pieces or a non-numeric piece raises an exception; when the file came
    ''' from disk, subXml_画面定義_Read catches it.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strArray() As String

        gudt項目Data(0).mintHome = 14
        ' Slot numbers follow this call order, and other code relies on them: 1 is the store, 6
        ' the item and 19 the season.
        strArray = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strArray, 0)
        strArray = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strArray, 1)
        strArray = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strArray, 2)
        strArray = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strArray, 3)
        strArray = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strArray, 4)
        strArray = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strArray, 5)
        strArray = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strArray, 6)
        strArray = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strArray, 7)
        strArray = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strArray, 8)
        strArray = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strArray, 9)
        strArray = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strArray, 10)
        strArray = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strArray, 11)
        strArray = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strArray, 12)
        strArray = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strArray, 13)
        strArray = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strArray, 14)
        strArray = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strArray, 15)
        strArray = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strArray, 16)
        strArray = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strArray, 17)
        strArray = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strArray, 18)
        strArray = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strArray, 19)
        strArray = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strArray, 20)
        strArray = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strArray, 21)
        strArray = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strArray, 22)
        strArray = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strArray, 23)
        strArray = Split(mXml画面定義.Xml年月日５, ",")
        Call sub各項目定義変換処理(strArray, 24)

        strArray = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strArray, 1)
        strArray = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strArray, 2)

        strArray = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strArray, 1)
        strArray = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strArray, 2)
        strArray = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strArray, 3)

        strArray = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strArray, 1)
        strArray = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strArray, 2)
        strArray = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strArray, 3)
        strArray = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strArray, 4)

        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' The command line is split the same way, and its pieces go to gudtCommandData for
        ' subCommand_処理.
        strArray = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strArray)

    End Sub

    ''' <summary>
    ''' Reads one check box record by position: 1 flag, 2 group name, 3 to 6 location and size, then
    ''' eight entries of flag, X, Y and caption from piece 7 to 38. CInt and CBool accept the padded
    ''' digits, e.g. "062" gives 62 and "1" gives True. Captions are trimmed of half- and full-width
    ''' spaces; the group name is not.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intj As Integer)

        gudtチェックボックス項目Data(intj).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(intj).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(intj).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(intj).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(intj).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(intj).mintSizeHeight = CInt(strData(6))
        gudtチェックボックス項目Data(intj).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(intj).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(intj).mintchkNm1_Y = CInt(strData(9))
        gudtチェックボックス項目Data(intj).mstrchkNm1 = strData(10).Trim
        gudtチェックボックス項目Data(intj).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(intj).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(intj).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(intj).mstrchkNm2 = strData(14).Trim
        gudtチェックボックス項目Data(intj).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(intj).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(intj).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(intj).mstrchkNm3 = strData(18).Trim
        gudtチェックボックス項目Data(intj).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(intj).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(intj).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(intj).mstrchkNm4 = strData(22).Trim
        gudtチェックボックス項目Data(intj).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(intj).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(intj).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(intj).mstrchkNm5 = strData(26).Trim
        gudtチェックボックス項目Data(intj).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(intj).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(intj).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(intj).mstrchkNm6 = strData(30).Trim
        gudtチェックボックス項目Data(intj).mblnchkNm7Flag = CBool(strData(31))
        gudtチェックボックス項目Data(intj).mintchkNm7_X = CInt(strData(32))
        gudtチェックボックス項目Data(intj).mintchkNm7_Y = CInt(strData(33))
        gudtチェックボックス項目Data(intj).mstrchkNm7 = strData(34).Trim
        gudtチェックボックス項目Data(intj).mblnchkNm8Flag = CBool(strData(35))
        gudtチェックボックス項目Data(intj).mintchkNm8_X = CInt(strData(36))
        gudtチェックボックス項目Data(intj).mintchkNm8_Y = CInt(strData(37))
        gudtチェックボックス項目Data(intj).mstrchkNm8 = strData(38).Trim


    End Sub

    ''' <summary>
    ''' Same layout and conversions as the check box parser, written to the radio array; e.g. the
    ''' caption 対象 followed by spaces and a full-width space is stored as 対象.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intj As Integer)

        gudtラジオボックス項目Data(intj).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(intj).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(intj).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(intj).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(intj).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(intj).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(intj).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(intj).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(intj).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(intj).mstrchkNm1 = strData(10).Trim
        gudtラジオボックス項目Data(intj).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(intj).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(intj).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(intj).mstrchkNm2 = strData(14).Trim
        gudtラジオボックス項目Data(intj).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(intj).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(intj).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(intj).mstrchkNm3 = strData(18).Trim
        gudtラジオボックス項目Data(intj).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(intj).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(intj).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(intj).mstrchkNm4 = strData(22).Trim
        gudtラジオボックス項目Data(intj).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(intj).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(intj).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(intj).mstrchkNm5 = strData(26).Trim
        gudtラジオボックス項目Data(intj).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(intj).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(intj).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(intj).mstrchkNm6 = strData(30).Trim
        gudtラジオボックス項目Data(intj).mblnchkNm7Flag = CBool(strData(31))
        gudtラジオボックス項目Data(intj).mintchkNm7_X = CInt(strData(32))
        gudtラジオボックス項目Data(intj).mintchkNm7_Y = CInt(strData(33))
        gudtラジオボックス項目Data(intj).mstrchkNm7 = strData(34).Trim
        gudtラジオボックス項目Data(intj).mblnchkNm8Flag = CBool(strData(35))
        gudtラジオボックス項目Data(intj).mintchkNm8_X = CInt(strData(36))
        gudtラジオボックス項目Data(intj).mintchkNm8_Y = CInt(strData(37))
        gudtラジオボックス項目Data(intj).mstrchkNm8 = strData(38).Trim


    End Sub

    ''' <summary>
    ''' Reads one item record by position, following the legend in subXML_NoFile. Numeric pieces are
    ''' padded text converted with CInt or CLng, e.g. "0220" gives 220; a non-numeric piece throws.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intj As Integer)

        gudt項目Data(intj).mstrName = strData(1)
        gudt項目Data(intj).mintFlag = CInt(strData(2))
        gudt項目Data(intj).mintKey = CInt(strData(3))
        gudt項目Data(intj).mintPosX = CInt(strData(4))
        gudt項目Data(intj).mintPosY = CInt(strData(5))
        gudt項目Data(intj).mintIndex = CInt(strData(6))
        gudt項目Data(intj).mintTabStop = CInt(strData(7))
        gudt項目Data(intj).mintHome = CInt(strData(8))
        gudt項目Data(intj).mintOrder = CInt(strData(9))
        gudt項目Data(intj).mintNoteFlag = CInt(strData(10))
        gudt項目Data(intj).mstrNoteContents = strData(11)
        ' ToTxtFlag counts only for Flag 1; any other flag, such as 10 for free selection, stores
        ' 0.
        If gudt項目Data(intj).mintFlag = 1 Then
            gudt項目Data(intj).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(intj).mintToTxtFlag = 0
        End If
        ' Item 16 keeps its range as text (InitFrom as is, InitTo trimmed) because its default
        ' InitTo is alphanumeric; every other item converts both ends to Long.
        If intj = 16 Then
            gudt項目Data(intj).mstrInitFrom = strData(13)
            gudt項目Data(intj).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(intj).mlngInitFrom = CLng(strData(13))
            gudt項目Data(intj).mlngInitTo = CLng(strData(14))
        End If
        ' Pieces 17 and 18 stay untrimmed; Shown applies TrimEnd to the title itself.
        gudt項目Data(intj).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(intj).mintCopyFlag = CInt(strData(16))
        gudt項目Data(intj).mstrMemo1 = strData(17)
        gudt項目Data(intj).mstrMemo2 = strData(18)

    End Sub

    ''' <summary>
    ''' Stores up to five command line pieces in gudtCommandData slots 1 to 5, piece 0 going to slot
    ''' 1. Further pieces are ignored, and slots without a piece keep their previous value.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intj As Integer
        Dim intUpper As Integer
        Dim intFrom As Integer


        intFrom = 0
        intUpper = strData.GetUpperBound(0)

        For intj = intFrom To intUpper
            Select Case intj
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next

    End Sub

    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intj As Integer)

        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm8 = strData(8)

        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm16 = strData(16)

        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm24 = strData(24)

        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intj).mstrHeaderNm30 = strData(30)

    End Sub

#End Region

#Region "イベントプロシージャ(Formのコントロール系)"
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Select Case e
        End Select

    End Sub

    ''' <summary>
    ''' Runs when the print-range form is shown. It redraws the header with the title and fills the
    ''' date field with today as yyyy/MM/dd, the format Fncデータ取得実行 turns into an eight-digit number.
    ''' Focus then goes to the store field.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            'ヘッダー・フッター
            Call .CntHP.mcntHP_Disp()

            .txt日付From.Text = Format(Now, "yyyy/MM/dd")
            .txt店舗From.Focus()

        End With

    End Sub

    ''' <summary>
    ''' Chooses the first field when the form redisplays. With processing store 99999, Flag 1
    ''' focuses the store range field; any other flag (10 in the default definition) focuses the
    ''' date and opens the free store selection. A fixed store always focuses the date.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                    Call .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()

            End If
        End With
    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
                Case 1
                Case 2
            End Select
        End With
    End Sub

    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        'フォーム破棄時の対応
        If gFrmプリント範囲 Is Nothing Then
            ' FormClosed sets gFrmプリント範囲 to Nothing, so a focus event after that ends here.
            Exit Sub
        End If

        With gFrmプリント範囲

            'キャンセル時の対応
            If .mblnChk_Cancel = False Then
                Select Case e '項目No
                    Case 1
                    Case 2
                End Select
            End If
            ' Cleared after every lost-focus event, so one cancel suppresses the handling of a
            ' single event only.
            .mblnChk_Cancel = False

        End With


    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e '項目No
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e '項目No
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e '項目No
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e '項目No
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e '項目No
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    ''' <summary>
    ''' Called on every focus change with the item number, but it acts only when the item differs
    ''' from the last one handled. Items 102, 104 and 105 call Sub部門自由選択, Subメーカー自由選択 or Sub季節自由選択
    ''' the first time, and never again in this run.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)


        If mintBakGot_e <> e Then
            '現在項目Noを保存する
            mintBakGot_e = e
            '
            '前回と項目Noが異なる場合、後処理を行う
            '
            With gFrmプリント範囲
                Select Case e '項目No
                    Case 102
                        If mblnBumonFree_Get = False Then
                            Call .Sub部門自由選択()
                            mblnBumonFree_Get = True
                        End If
                    Case 104
                        If mblnMakerFree_Get = False Then
                            Call .Subメーカー自由選択()
                            mblnMakerFree_Get = True
                        End If
                    Case 105
                        If mblnkisetFree_Get = False Then
                            Call .Sub季節自由選択()
                            mblnkisetFree_Get = True
                        End If
                End Select
            End With
        End If

    End Sub
#End Region

#Region "プロシジャ"
    'ＣＳＶ書出し
    Private Sub subＣＳＶ書出処理()
        Dim intDa_ret As Integer

        ' Exports gdtbMain as CSV. It shows message 26, lets pfcCSV_Write_Main pick the target,
        ' and on status 0 writes the heading, title rows and item rows. Status 1, 2 or any other
        ' value shows message 21, 22 or 20. A complete write stores the chosen folder in
        ' gstrIniCSV_WRITE_PATHLast, which FormClosed saves.
        With gobjCommDB
            If (.FncGET_MSG(26, 26) = True) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        ' Mode 5 puts the message set above on the key bar.
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        'タイトル設定
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "ＣＳＶ書出し"

        '初期パス
        If gintIniCSV_WRITE_Last = 1 Then
            ' With the last-folder option at 1, the dialog starts in the folder last written;
            ' otherwise it starts in the configured CSV folder.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        'デフォルトファイル名
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "_" + gstrPGMID + ".csv"
        'タイプ複数可（ ｜（パイプ）で区切る）
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        'チェックタイプ　.が必要
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()

        ' Status left by pfcCSV_Write_Main; only 0 leads to writing.
        intDa_ret = gobjCommDB.mintCSV_Write_Status

        '①ファイルオープン
        If intDa_ret = 0 Then
            '②ヘッダーセット
            If fncCSV_Write_Head() = True Then
                '③アイテムセット
                If fncCSV_Write_Item() = True Then

                    With gobjCommDB
                        If (.FncGET_MSG(27, 27) = True) Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    ' Only a complete write updates the remembered folder.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path

                End If
            End If
        ElseIf intDa_ret = 1 Then
            With gobjCommDB
                If (.FncGET_MSG(21, 21) = True) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        ElseIf intDa_ret = 2 Then
            With gobjCommDB
                If (.FncGET_MSG(22, 22) = True) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        Else
            With gobjCommDB
                If (.FncGET_MSG(20, 20) = True) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        End If

    End Sub


    '②ヘッダーセット
    Private Function fncCSV_Write_Head() As Boolean

        Dim strHead As String

        ' The first line is the title without spaces, followed by the program ID in parentheses
        ' and a line break. It is passed with False, while every later line passes True.
        strHead = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "(" + gstrPGMID + ")" + vbCrLf

        '先頭につける文字列を指定しない場合
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead) = True Then
            'ヘッダーセット成功時
            If fncCSV_Write_Title() = True Then
                'OK
                fncCSV_Write_Head = True
            Else
                '失敗
                fncCSV_Write_Head = False
            End If
        Else
            'エラー
            With gobjCommDB
                If (.FncGET_MSG(20, 20) = True) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            fncCSV_Write_Head = False
        End If

    End Function
    '②ヘッダーセット
    Private Function fncCSV_Write_Title() As Boolean

        Dim strTitle As String

        'ヘッダーセット ----------------
        strTitle = ""

        ' The first title line is four commas, i.e. five empty fields.
        strTitle = strTitle & "," & "" & "," & "" & "," & "" & ","

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle) = True Then
            'OK
            fncCSV_Write_Title = True
        Else
            'エラー
            With gobjCommDB
                If (.FncGET_MSG(20, 20) = True) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            fncCSV_Write_Title = False
        End If

        'ヘッダーセット ----------------
        If fncCSV_Write_Title = True Then

            strTitle = ""

            Dim intI As Integer
            intI = 1
            ' Column title row with 19 fields to match the item rows. It is built from header
            ' record A, with 品番区分名称 and two ブランド名称 titles added and piece 9 replaced by 投入日 or 仕上日
            ' according to gintType_S.
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & ","
            strTitle = strTitle & "品番区分名称" & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 & ","
            strTitle = strTitle & "ブランド名称" & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 & ","
            If gintType_S = 0 Then
                strTitle = strTitle & "投入日,"
            Else
                strTitle = strTitle & "仕上日,"
            End If
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 & ","
            strTitle = strTitle & "ブランド名称" & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 & ","
            strTitle = strTitle & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 & ","

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle) = True Then
                'OK
                fncCSV_Write_Title = True
            Else
                'エラー
                With gobjCommDB
                    If (.FncGET_MSG(20, 20) = True) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                fncCSV_Write_Title = False
            End If
        End If

    End Function


    '③アイテムセット
    Private Function fncCSV_Write_Item() As Boolean

        ' Writes one line per gdtbMain row in the table's current, sorted order, always 19 fields
        ' whatever the row type. The progress bar runs from 0 to rows minus 1. On the first failed
        ' write, Exit Function leaves without setting the result, so the function returns False.
        Dim intI As Integer
        Dim intMaxRow As Integer
        Dim intType As Integer
        Dim strItem As String
        Dim decHKIN As Decimal
        Dim decSKIN As Decimal
        Dim blnRet As Boolean
        Dim rowI As DataRow

        intMaxRow = gdtbMain.Rows.Count
        intI = 0
        With gFrmプリント範囲
            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intMaxRow - 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
            blnRet = True
            For intI = 0 To intMaxRow - 1
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intI
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                rowI = gdtbMain.Rows(intI)
                strItem = ""
                ' TYPE selects the layout: 0 is an order with its purchase, 1 an order only, 2 a
                ' purchase only. Any other value writes an empty line.
                intType = rowI("TYPE")
                Select Case intType
                    Case 0 '発注仕入

                        ' Each amount is quantity times unit price in Decimal, e.g. 3 at 1500
                        ' gives 4500, printed with ###0 and so without separators. Unit prices are
                        ' printed through CInt, which rounds a .5 to the even neighbour, e.g.
                        ' 1500.5 prints as 1500.
                        decHKIN = CDec(rowI("HKOSU")) * CDec(rowI("HUKIN"))
                        decSKIN = CDec(rowI("SKOSU")) * CDec(rowI("SUKIN"))

                        strItem = strItem & Format(CInt(rowI("HINKUBN")), "#0") & ","
                        strItem = strItem & CStr(rowI("HKNAME")) & ","
                        strItem = strItem & Format(CInt(rowI("MAKER")), "#0") & ","
                        strItem = strItem & CStr(rowI("MNAME")) & ","
                        strItem = strItem & CStr(rowI("HINBAN")) & ","
                        strItem = strItem & CStr(rowI("HNAME")) & ","
                        strItem = strItem & Format(CInt(rowI("HKOSU")), "###0") & ","
                        strItem = strItem & Format(CInt(rowI("HUKIN")), "###0") & ","
                        strItem = strItem & Format(decHKIN, "###0") & ","
                        strItem = strItem & Format(CInt(rowI("HDENP")), "#0") & ","
                        ' HNDATE is an eight-digit number shown with slashes by the 0000/00/00
                        ' mask; 0 prints as 0000/00/00.
                        strItem = strItem & Format(CInt(rowI("HNDATE")), "0000/00/00") & ","
                        ' Four fields (one blank, three empty) fill the purchase-side brand, brand
                        ' name, item and name columns, which the order side already shows. The
                        ' purchase quantity, price, amount and slip follow.
                        strItem = strItem & " ,,,,"
                        strItem = strItem & Format(CInt(rowI("SKOSU")), "###0") & ","
                        strItem = strItem & Format(CInt(rowI("SUKIN")), "###0") & ","
                        strItem = strItem & Format(decSKIN, "###0") & ","
                        strItem = strItem & Format(CInt(rowI("SDENP")), "#0") & ","

                    Case 1 '発注
                        decHKIN = CDec(rowI("HKOSU")) * CDec(rowI("HUKIN"))

                        strItem = strItem & Format(CInt(rowI("HINKUBN")), "#0") & ","
                        strItem = strItem & CStr(rowI("HKNAME")) & ","
                        strItem = strItem & Format(CInt(rowI("MAKER")), "#0") & ","
                        strItem = strItem & CStr(rowI("MNAME")) & ","
                        strItem = strItem & CStr(rowI("HINBAN")) & ","
                        strItem = strItem & CStr(rowI("HNAME")) & ","
                        strItem = strItem & Format(CInt(rowI("HKOSU")), "###0") & ","
                        strItem = strItem & Format(CInt(rowI("HUKIN")), "###0") & ","
                        strItem = strItem & Format(decHKIN, "###0") & ","
                        strItem = strItem & Format(CInt(rowI("HDENP")), "#0") & ","
                        strItem = strItem & Format(CInt(rowI("HNDATE")), "0000/00/00") & ","
                        ' Eight blank fields cover the whole purchase side.
                        strItem = strItem & " ,,,,,,,,"

                    Case 2 '仕入
                        decSKIN = CDec(rowI("SKOSU")) * CDec(rowI("SUKIN"))


                        ' A purchase-only row keeps the class and class name in the first two
                        ' columns. It leaves the other nine order columns empty and writes brand,
                        ' item and name in the purchase-side columns.
                        strItem = strItem & Format(CInt(rowI("HINKUBN")), "#0") & ","
                        strItem = strItem & CStr(rowI("HKNAME")) & ","
                        strItem = strItem & ",,,,,,,,,"
                        strItem = strItem & Format(CInt(rowI("MAKER")), "#0") & ","
                        strItem = strItem & CStr(rowI("MNAME")) & ","
                        strItem = strItem & CStr(rowI("HINBAN")) & ","
                        strItem = strItem & CStr(rowI("HNAME")) & ","
                        strItem = strItem & Format(CInt(rowI("SKOSU")), "###0") & ","
                        strItem = strItem & Format(CInt(rowI("SUKIN")), "###0") & ","
                        strItem = strItem & Format(decSKIN, "###0") & ","
                        strItem = strItem & Format(CInt(rowI("SDENP")), "#0") & ","

                End Select
                If FncCSV_Write(strItem) = False Then
                    blnRet = False
                    Exit Function
                End If

            Next
        End With

        Return blnRet

    End Function

    ''' <summary>
    ''' Writes one line through pfcCSV_Write_Item; on failure it shows message 20 and returns False.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        FncCSV_Write = True
        'gobjCommDBがpublic&New(コンストラクタ)が必要
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then

            'OK
        Else
            'エラー
            With gobjCommDB
                If (.FncGET_MSG(20, 20) = True) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            FncCSV_Write = False
        End If
    End Function

    ''' <summary>
    ''' Defines gdtbMain. Its nine key columns (class, maker, item, the order's date, slip and line,
    ''' the purchase's date, slip and line) form the primary key that Find and duplicate checks use.
    ''' Every column defaults to 0 or an empty string, so the side a row does not fill reads as
    ''' zero.
    ''' </summary>
    Private Sub subMain_MDataTable_Set()
        gdtbMain.Clear()

        Dim dtbColumnM(8) As DataColumn

        dtbColumnM(0) = gdtbMain.Columns.Add("HINKUBN", GetType(Integer))
        dtbColumnM(1) = gdtbMain.Columns.Add("MAKER", GetType(Integer))
        dtbColumnM(2) = gdtbMain.Columns.Add("HINBAN", GetType(String))
        dtbColumnM(3) = gdtbMain.Columns.Add("HDATE", GetType(Integer))
        dtbColumnM(4) = gdtbMain.Columns.Add("HDENP", GetType(Integer))
        dtbColumnM(5) = gdtbMain.Columns.Add("HGYO", GetType(Integer))
        dtbColumnM(6) = gdtbMain.Columns.Add("SDATE", GetType(Integer))
        dtbColumnM(7) = gdtbMain.Columns.Add("SDENP", GetType(Integer))
        dtbColumnM(8) = gdtbMain.Columns.Add("SGYO", GetType(Integer))

        gdtbMain.Columns("HINKUBN").DefaultValue = 0
        gdtbMain.Columns("MAKER").DefaultValue = 0
        gdtbMain.Columns("HINBAN").DefaultValue = ""
        gdtbMain.Columns("HDATE").DefaultValue = 0
        gdtbMain.Columns("HDENP").DefaultValue = 0
        gdtbMain.Columns("HGYO").DefaultValue = 0
        gdtbMain.Columns("SDATE").DefaultValue = 0
        gdtbMain.Columns("SDENP").DefaultValue = 0
        gdtbMain.Columns("SGYO").DefaultValue = 0

        ' Find keys elsewhere are built in this same column order.
        gdtbMain.PrimaryKey = dtbColumnM

        gdtbMain.Columns.Add("HKNAME", GetType(String))
        gdtbMain.Columns("HKNAME").DefaultValue = ""

        gdtbMain.Columns.Add("MNAME", GetType(String))
        gdtbMain.Columns("MNAME").DefaultValue = ""
        gdtbMain.Columns.Add("HNAME", GetType(String))
        gdtbMain.Columns("HNAME").DefaultValue = ""

        gdtbMain.Columns.Add("HDKIN", GetType(Decimal))
        gdtbMain.Columns("HDKIN").DefaultValue = 0
        gdtbMain.Columns.Add("HUKIN", GetType(Decimal))
        gdtbMain.Columns("HUKIN").DefaultValue = 0
        gdtbMain.Columns.Add("HKOSU", GetType(Decimal))
        gdtbMain.Columns("HKOSU").DefaultValue = 0
        gdtbMain.Columns.Add("HNDATE", GetType(Decimal))
        gdtbMain.Columns("HNDATE").DefaultValue = 0

        gdtbMain.Columns.Add("SDKIN", GetType(Decimal))
        gdtbMain.Columns("SDKIN").DefaultValue = 0
        gdtbMain.Columns.Add("SUKIN", GetType(Decimal))
        gdtbMain.Columns("SUKIN").DefaultValue = 0
        gdtbMain.Columns.Add("SKOSU", GetType(Decimal))
        gdtbMain.Columns("SKOSU").DefaultValue = 0

        ' Set by the three SubMain routines: 0 order with purchase, 1 order only, 2 purchase only.
        gdtbMain.Columns.Add("TYPE", GetType(Integer))
        gdtbMain.Columns("TYPE").DefaultValue = 0

        ' SubHinban_Check sets this after sorting: 1 on the first row of each run of the same
        ' class, maker and item.
        gdtbMain.Columns.Add("HINFLAG", GetType(Integer))
        gdtbMain.Columns("HINFLAG").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' Defines the order work table. The loader in this class sets the line column HGYO to 0, so
    ''' order lines with the same class, maker, item, date and slip share one row.
    ''' </summary>
    Private Sub subSUB_H_DataTable_Set()
        gdtbSub_H.Clear()

        Dim dtbColumnS(5) As DataColumn

        dtbColumnS(0) = gdtbSub_H.Columns.Add("HHINKUBN", GetType(Integer))
        dtbColumnS(1) = gdtbSub_H.Columns.Add("HMAKER", GetType(Integer))
        dtbColumnS(2) = gdtbSub_H.Columns.Add("HHINBAN", GetType(String))
        dtbColumnS(3) = gdtbSub_H.Columns.Add("HDATE", GetType(Integer))
        dtbColumnS(4) = gdtbSub_H.Columns.Add("HDENP", GetType(Integer))
        dtbColumnS(5) = gdtbSub_H.Columns.Add("HGYO", GetType(Integer))

        gdtbSub_H.Columns("HHINKUBN").DefaultValue = 0
        gdtbSub_H.Columns("HMAKER").DefaultValue = 0
        gdtbSub_H.Columns("HHINBAN").DefaultValue = ""
        gdtbSub_H.Columns("HDATE").DefaultValue = 0
        gdtbSub_H.Columns("HDENP").DefaultValue = 0
        gdtbSub_H.Columns("HGYO").DefaultValue = 0

        gdtbSub_H.PrimaryKey = dtbColumnS

        gdtbSub_H.Columns.Add("HNAME", GetType(String))
        gdtbSub_H.Columns("HNAME").DefaultValue = ""

        gdtbSub_H.Columns.Add("HUKIN", GetType(Decimal))
        gdtbSub_H.Columns("HUKIN").DefaultValue = 0
        gdtbSub_H.Columns.Add("HDKIN", GetType(Decimal))
        gdtbSub_H.Columns("HDKIN").DefaultValue = 0
        gdtbSub_H.Columns.Add("HKOSU", GetType(Decimal))
        gdtbSub_H.Columns("HKOSU").DefaultValue = 0
        gdtbSub_H.Columns.Add("HNDATE", GetType(Decimal))
        gdtbSub_H.Columns("HNDATE").DefaultValue = 0


    End Sub
    ''' <summary>
    ''' Defines the purchase work table. Its key holds both the order a purchase answers (SHDATE,
    ''' SHDENP) and the purchase itself (SDATE, SDENP). The loader sets both line columns to 0, so
    ''' lines of one purchase slip for the same item and order share a row.
    ''' </summary>
    Private Sub subSUB_S_DataTable_Set()
        gdtbSub_S.Clear()

        Dim dtbColumnS(8) As DataColumn

        dtbColumnS(0) = gdtbSub_S.Columns.Add("SHINKUBN", GetType(Integer))
        dtbColumnS(1) = gdtbSub_S.Columns.Add("SMAKER", GetType(Integer))
        dtbColumnS(2) = gdtbSub_S.Columns.Add("SHINBAN", GetType(String))
        dtbColumnS(3) = gdtbSub_S.Columns.Add("SHDATE", GetType(Integer))
        dtbColumnS(4) = gdtbSub_S.Columns.Add("SHDENP", GetType(Integer))
        dtbColumnS(5) = gdtbSub_S.Columns.Add("SHGYO", GetType(Integer))
        dtbColumnS(6) = gdtbSub_S.Columns.Add("SDATE", GetType(Integer))
        dtbColumnS(7) = gdtbSub_S.Columns.Add("SDENP", GetType(Integer))
        dtbColumnS(8) = gdtbSub_S.Columns.Add("SGYO", GetType(Integer))

        gdtbSub_S.Columns("SHINKUBN").DefaultValue = 0
        gdtbSub_S.Columns("SMAKER").DefaultValue = 0
        gdtbSub_S.Columns("SHINBAN").DefaultValue = ""
        gdtbSub_S.Columns("SHDATE").DefaultValue = 0
        gdtbSub_S.Columns("SHDENP").DefaultValue = 0
        gdtbSub_S.Columns("SHGYO").DefaultValue = 0
        gdtbSub_S.Columns("SDATE").DefaultValue = 0
        gdtbSub_S.Columns("SDENP").DefaultValue = 0
        gdtbSub_S.Columns("SGYO").DefaultValue = 0

        gdtbSub_S.PrimaryKey = dtbColumnS

        gdtbSub_S.Columns.Add("SNAME", GetType(String))
        gdtbSub_S.Columns("SNAME").DefaultValue = ""

        gdtbSub_S.Columns.Add("SUKIN", GetType(Decimal))
        gdtbSub_S.Columns("SUKIN").DefaultValue = 0
        gdtbSub_S.Columns.Add("SDKIN", GetType(Decimal))
        gdtbSub_S.Columns("SDKIN").DefaultValue = 0
        gdtbSub_S.Columns.Add("SKOSU", GetType(Decimal))
        gdtbSub_S.Columns("SKOSU").DefaultValue = 0


    End Sub

    ''' <summary>
    ''' Merges the sorted gdtbSub_H and gdtbSub_S into gdtbMain as a merge of two sorted lists. Each
    ''' step consumes one order row, one purchase row or one of each, so 2 orders and 3 purchases
    ''' take 3 to 5 steps. With both tables empty, gdtbMain stays empty. Both inputs must be sorted
    ''' in the key order that Sub発注_Or_仕入 compares.
    ''' </summary>
    Private Function FncSub_To_main() As Boolean
        Dim intHCount As Integer
        Dim intSCount As Integer
        Dim intHMax As Integer
        Dim intSMax As Integer


        FncSub_To_main = True

        intHMax = gdtbSub_H.Rows.Count - 1
        intSMax = gdtbSub_S.Rows.Count - 1

        intHCount = 0
        intSCount = 0

        gdtbMain.Clear()

        ' Or keeps the loop going while either side has rows; SubMain_Data_sakusei handles the
        ' side that has run out.
        Do While intHCount <= intHMax Or intSCount <= intSMax

            Call SubMain_Data_sakusei(intHMax, intSMax, intHCount, intSCount)

        Loop
    End Function

    ''' <summary>
    ''' Chooses the next step. Once the orders are used up, each remaining purchase is added as
    ''' purchase only; once the purchases are used up, each remaining order is added as order only;
    ''' otherwise the two current rows are compared. The ByRef indexes are advanced by the SubMain
    ''' routines.
    ''' </summary>
    Private Sub SubMain_Data_sakusei(ByVal intHMax As Integer, ByVal intSMax As Integer, ByRef intH As Integer, ByRef intS As Integer)
        Dim rowH As DataRow
        Dim rowS As DataRow

        If intH > intHMax Then
            '発注終了
            rowS = gdtbSub_S.Rows(intS)
            Call SubMain_仕入(intS, rowS)

        ElseIf intS > intSMax Then
            '仕入終了
            rowH = gdtbSub_H.Rows(intH)
            Call SubMain_発注(intH, rowH)
        Else
            '通常
            rowH = gdtbSub_H.Rows(intH)
            rowS = gdtbSub_S.Rows(intS)

            Call Sub発注_Or_仕入(intH, intS, rowH, rowS)
        End If


    End Sub

    ''' <summary>
    ''' Compares the current order and purchase key by key: class, maker, trimmed item code, then
    ''' the order date and slip. The smaller side is added alone and advanced; equal keys make one
    ''' combined row and advance both. The purchase side uses the order it answers (SHDATE, SHDENP),
    ''' not its own date.
    ''' </summary>
    Private Sub Sub発注_Or_仕入(ByRef intH As Integer, ByRef intS As Integer, ByVal rowH As DataRow, ByVal rowS As DataRow)
        '******************************************************
        '比較する。
        '******************************************************


        Dim decH As Decimal
        Dim decS As Decimal
        Dim intHDATE As Integer
        Dim intHDENP As Integer
        Dim intHGYO As Integer
        Dim intSHDATE As Integer
        Dim intSHDENP As Integer
        Dim intSHGYO As Integer
        Dim intHinKubn As Integer
        Dim intSHinKubn As Integer
        Dim intMaker As Integer
        Dim intSMaker As Integer
        Dim strHinban As String
        Dim strSHinban As String

        intHinKubn = CInt(rowH("HHINKUBN"))
        intMaker = CInt(rowH("HMAKER"))
        strHinban = CStr(rowH("HHINBAN")).Trim
        intHDATE = CInt(rowH("HDATE"))
        intHDENP = CInt(rowH("HDENP"))
        intHGYO = CInt(rowH("HGYO"))

        intSHinKubn = CInt(rowS("SHINKUBN"))
        intSMaker = CInt(rowS("SMAKER"))
        strSHinban = CStr(rowS("SHINBAN")).Trim
        intSHDATE = CInt(rowS("SHDATE"))
        intSHDENP = CInt(rowS("SHDENP"))
        intSHGYO = CInt(rowS("SHGYO"))

        ' Date and slip are packed into one number: date times 1,000,000,000 plus slip. E.g. date
        ' 3 with slip 7 gives 3000000007 and slip 9 gives 3000000009, so slip 7 comes first. This
        ' ordering holds while slip numbers stay below 1,000,000,000.
        decH = CDec(intHDATE) * 1000000000D + intHDENP
        decS = CDec(intSHDATE) * 1000000000D + intSHDENP

        ' Classes are compared as stored in the work tables, before FncHinban_Kubn_Name groups
        ' them, so 13 and 12 differ here although both become 10 in gdtbMain.
        If intHinKubn = intSHinKubn Then

            If intMaker = intSMaker Then

                If strHinban = strSHinban Then
                    ' A second purchase answering the same order meets that order already
                    ' consumed. It compares against the next order, or none, and is added as
                    ' purchase only.
                    If decH = decS Then
                        '発注仕入
                        Call SubMain_発注仕入(intH, intS, rowH, rowS)
                    ElseIf decH > decS Then
                        '仕入
                        Call SubMain_仕入(intS, rowS)

                    Else
                        '発注 
                        Call SubMain_発注(intH, rowH)

                    End If
                ElseIf strHinban > strSHinban Then
                    '仕入
                    Call SubMain_仕入(intS, rowS)
                Else
                    '発注 
                    Call SubMain_発注(intH, rowH)
                End If

            ElseIf intMaker > intSMaker Then
                '仕入
                Call SubMain_仕入(intS, rowS)
            Else
                '発注 
                Call SubMain_発注(intH, rowH)

            End If

        ElseIf intHinKubn > intSHinKubn Then
            '仕入
            Call SubMain_仕入(intS, rowS)

        Else
            '発注
            Call SubMain_発注(intH, rowH)

        End If

    End Sub

    ''' <summary>
    ''' Adds an order-only row (TYPE 1) and advances the order index; the purchase columns keep
    ''' their 0 defaults.
    ''' </summary>
    Private Sub SubMain_発注(ByRef intH As Integer, ByVal rowH As DataRow)
        Dim intHinKubn2 As Integer
        Dim rowM As DataRow

        intHinKubn2 = CInt(rowH("HHINKUBN"))
        rowM = gdtbMain.NewRow

        rowM("MAKER") = CInt(rowH("HMAKER"))
        rowM("HINBAN") = CStr(rowH("HHINBAN"))
        rowM("MNAME") = FncMaker_Name_Get(CInt(rowH("HMAKER")))
        ' FncHinban_Kubn_Name takes the class ByRef and replaces it with its group base, so the
        ' HINKUBN stored next is that base; e.g. 13 gives 韓国ＯＲＧ and 10. This call must stay before
        ' that assignment.
        rowM("HKNAME") = FncHinban_Kubn_Name(intHinKubn2)
        rowM("HINKUBN") = intHinKubn2
        rowM("HDATE") = CInt(rowH("HDATE"))
        rowM("HDENP") = CInt(rowH("HDENP"))
        rowM("HGYO") = CInt(rowH("HGYO"))

        rowM("HNAME") = CStr(rowH("HNAME"))

        rowM("HUKIN") = CDec(rowH("HUKIN"))
        rowM("HDKIN") = CDec(rowH("HDKIN"))
        rowM("HKOSU") = CDec(rowH("HKOSU"))
        rowM("HNDATE") = CInt(rowH("HNDATE"))

        rowM("TYPE") = 1

        gdtbMain.Rows.Add(rowM)

        intH = intH + 1
    End Sub

    ''' <summary>
    ''' Adds a purchase-only row (TYPE 2) with the order date, slip and line left at 0. Its name
    ''' comes from SNAME but is stored in HNAME, which the CSV prints on the purchase side.
    ''' </summary>
    Private Sub SubMain_仕入(ByRef intS As Integer, ByVal rowS As DataRow)
        Dim intHinKubn2 As Integer
        Dim rowM As DataRow
        Dim rowSEARCH As DataRow

        intHinKubn2 = CInt(rowS("SHINKUBN"))
        rowM = gdtbMain.NewRow

        rowM("MAKER") = CInt(rowS("SMAKER"))
        rowM("HINBAN") = CStr(rowS("SHINBAN"))
        rowM("MNAME") = FncMaker_Name_Get(CInt(rowS("SMAKER")))
        rowM("HKNAME") = FncHinban_Kubn_Name(intHinKubn2)
        rowM("HINKUBN") = intHinKubn2
        rowM("SDATE") = CInt(rowS("SDATE"))
        rowM("SDENP") = CInt(rowS("SDENP"))
        rowM("SGYO") = CInt(rowS("SGYO"))
        rowM("HNAME") = CStr(rowS("SNAME"))

        rowM("SUKIN") = CDec(rowS("SUKIN"))
        rowM("SDKIN") = CDec(rowS("SDKIN"))
        rowM("SKOSU") = CDec(rowS("SKOSU"))

        rowM("TYPE") = 2

        ' One slip answering two orders not fetched gives the same key twice; the quantity is added.
        rowSEARCH = gdtbMain.Rows.Find(New Object() {rowM("HINKUBN"), rowM("MAKER"), rowM("HINBAN"), 0, 0, 0, rowM("SDATE"), rowM("SDENP"), rowM("SGYO")})
        ' The key uses the grouped class and 0 for the three order columns, so it matches only
        ' rows whose order columns are all 0, such as an earlier purchase-only row with the same
        ' purchase slip.
        If rowSEARCH Is Nothing Then
            gdtbMain.Rows.Add(rowM)
        Else
            rowSEARCH("SKOSU") = CDec(rowSEARCH("SKOSU")) + CDec(rowM("SKOSU"))
        End If

        intS = intS + 1
    End Sub

    ''' <summary>
    ''' Adds a combined row (TYPE 0). Identity and name come from the order; prices and quantities
    ''' come from both sides, and each side keeps its own date, slip and line. Both indexes advance.
    ''' </summary>
    Private Sub SubMain_発注仕入(ByRef intH As Integer, ByRef intS As Integer, ByVal RowH As DataRow, ByVal RowS As DataRow)

        Dim intHinKubn2 As Integer
        Dim rowM As DataRow

        intHinKubn2 = CInt(RowH("HHINKUBN"))
        rowM = gdtbMain.NewRow

        rowM("MAKER") = CInt(RowH("HMAKER"))
        rowM("HINBAN") = CStr(RowH("HHINBAN"))
        rowM("MNAME") = FncMaker_Name_Get(CInt(RowH("HMAKER")))
        rowM("HKNAME") = FncHinban_Kubn_Name(intHinKubn2)
        rowM("HINKUBN") = intHinKubn2

        rowM("HDATE") = CInt(RowH("HDATE"))
        rowM("HDENP") = CInt(RowH("HDENP"))
        rowM("HGYO") = CInt(RowH("HGYO"))
        rowM("SDATE") = CInt(RowS("SDATE"))
        rowM("SDENP") = CInt(RowS("SDENP"))
        rowM("SGYO") = CInt(RowS("SGYO"))
        rowM("HNAME") = CStr(RowH("HNAME"))


        rowM("HUKIN") = CDec(RowH("HUKIN"))
        rowM("HDKIN") = CDec(RowH("HDKIN"))
        rowM("HKOSU") = CDec(RowH("HKOSU"))
        rowM("HNDATE") = CInt(RowH("HNDATE"))

        rowM("SUKIN") = CDec(RowS("SUKIN"))
        rowM("SDKIN") = CDec(RowS("SDKIN"))
        rowM("SKOSU") = CDec(RowS("SKOSU"))

        rowM("TYPE") = 0

        gdtbMain.Rows.Add(rowM)

        intH = intH + 1
        intS = intS + 1

    End Sub


    ''' <summary>
    ''' Looks up the maker name through the shared gobjMaker for the configured company; an unknown
    ''' code gives an empty name. gobjMaker keeps this code and name afterwards.
    ''' </summary>
    Private Function FncMaker_Name_Get(ByVal intMaker As Integer) As String
        Dim strMakerName As String

        strMakerName = ""
        With gobjMaker
            .mintKaisya = gintIni会社
            .mintCd = intMaker
            If .fncMaker_Check = True Then
                strMakerName = .mstrMaker_Name
            End If
        End With

        FncMaker_Name_Get = strMakerName
    End Function

    ''' <summary>
    ''' Reads a product's class from the product master by company, store and JAN code, clearing the
    ''' buffer first so no earlier product's values remain. A product that is not found gives 0,
    ''' which FncHinban_Kubn_Name reports as その他 with 80.
    ''' </summary>
    Private Function FncHinban_Kubn_Get(ByVal intTenpo As Integer, ByVal lngJan As Long) As Integer
        Dim intKubn As Integer

        intKubn = 0
        With gobjSyohn
            Call .sub商品_Clear_All()
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = intTenpo
            .mudtSYOHN(0).mlngCD = lngJan
            If .fnc商品_get = True Then
                intKubn = .mudtSYOHN(0).mintHINKUBN2

            End If
        End With
        Return intKubn


    End Function

    ''' <summary>
    ''' Maps a class to the name of its group of ten and, through ByRef, replaces the caller's value
    ''' with the group base: 1 to 9 become 1, 10 to 19 become 10, and so on up to 60 to 69 as 60.
    ''' Anything else, including 0, negatives and 70 or more, becomes その他 with 80, so every result
    ''' is at least 1.
    ''' </summary>
    Private Function FncHinban_Kubn_Name(ByRef intHinKubn As Integer) As String
        Dim sReturn As String

        sReturn = ""
        Select Case intHinKubn
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9
                sReturn = "中国ＯＲＧ"
                intHinKubn = 1
            Case 10, 11, 12, 13, 14, 15, 16, 17, 18, 19
                sReturn = "韓国ＯＲＧ"
                intHinKubn = 10
            Case 20, 21, 22, 23, 24, 25, 26, 27, 28, 29
                sReturn = "ＱＯＥＭ"
                intHinKubn = 20
            Case 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                sReturn = "国内ＯＲＧ"
                intHinKubn = 30
            Case 40, 41, 42, 43, 44, 45, 46, 47, 48, 49
                sReturn = "ＯＥＭ"
                intHinKubn = 40
            Case 50, 51, 52, 53, 54, 55, 56, 57, 58, 59
                sReturn = "Ｖ／ＢＡＹ"
                intHinKubn = 50
            Case 60, 61, 62, 63, 64, 65, 66, 67, 68, 69
                sReturn = "Ｕ／ＢＡＹ"
                intHinKubn = 60
            Case Else
                sReturn = "その他"
                intHinKubn = 80
        End Select

        Return sReturn
    End Function

    ''' <summary>
    ''' Loads one monitor output table of order lines into gdtbSub_H. Lines with the same class,
    ''' maker, item, order date (S_DATE) and slip are summed into one row: quantities 4 and 6 on one
    ''' slip give HKOSU 10. Name, prices and delivery date come from the first line seen.
    ''' </summary>
    Private Sub subdtbM_To_Sub_H(ByVal dtbM As DataTable)
        Dim intRows As Integer
        Dim strKey() As Object
        Dim rowSEARCH As DataRow
        Dim rowS As DataRow
        Dim i As Integer

        intRows = dtbM.Rows.Count
        ReDim strKey(5)
        For i = 0 To intRows - 1

            rowS = dtbM.Rows(i)
            strKey(0) = CInt(rowS("HINKUBN2"))
            strKey(1) = CInt(rowS("MAKER"))
            strKey(2) = CStr(rowS("HINBAN"))
            strKey(3) = CInt(rowS("S_DATE"))
            strKey(4) = CInt(rowS("DENP"))
            strKey(5) = 0
            ' The key follows the primary key column order; position 5 is the line, set to 0.
            rowSEARCH = gdtbSub_H.Rows.Find(strKey)

            If rowSEARCH Is Nothing Then
                rowSEARCH = gdtbSub_H.NewRow

                rowSEARCH("HHINKUBN") = CInt(rowS("HINKUBN2"))
                rowSEARCH("HMAKER") = CInt(rowS("MAKER"))
                rowSEARCH("HHINBAN") = CStr(rowS("HINBAN"))
                rowSEARCH("HDATE") = CInt(rowS("S_DATE"))
                rowSEARCH("HDENP") = CInt(rowS("DENP"))
                rowSEARCH("HGYO") = 0
                rowSEARCH("HNAME") = Fnc品番名称(CInt(rowS("MAKER")), CStr(rowS("HINBAN")))
                ' TAXKUBN 0 or 2 takes UKIN and DKIN, and 1 takes UKINS and DKINS; any other value
                ' leaves both prices at 0.
                Select Case CInt(rowS("TAXKUBN"))
                    Case 0, 2
                        '外税
                        rowSEARCH("HUKIN") = CDec(rowS("UKIN"))
                        rowSEARCH("HDKIN") = CDec(rowS("DKIN"))
                    Case 1
                        '内税
                        rowSEARCH("HUKIN") = CDec(rowS("UKINS"))
                        rowSEARCH("HDKIN") = CDec(rowS("DKINS"))
                End Select

                rowSEARCH("HKOSU") = CDec(rowS("KOSU"))
                ' Delivery date from NDATE or NDATE1, chosen by the same gintType_S that picks the
                ' date filter and the CSV column title.
                If gintType_S = 0 Then
                    rowSEARCH("HNDATE") = CInt(rowS("NDATE"))
                Else
                    rowSEARCH("HNDATE") = CInt(rowS("NDATE1"))
                End If
                gdtbSub_H.Rows.Add(rowSEARCH)
            Else

                rowSEARCH("HKOSU") = CDec(rowSEARCH("HKOSU")) + CDec(rowS("KOSU"))

            End If

        Next

    End Sub

    ''' <summary>
    ''' Loads one monitor output table of purchase lines into gdtbSub_S. The key is class, maker,
    ''' item, the order date and slip answered (HSDATE, HDENP), and the purchase date and slip. A
    ''' repeated key adds its quantity to the first row, which keeps its prices and name.
    ''' </summary>
    Private Sub subdtbM_To_Sub_S(ByVal dtbM As DataTable)
        Dim intRows As Integer
        Dim strKey() As Object
        Dim rowSEARCH As DataRow
        Dim rowS As DataRow
        Dim i As Integer

        intRows = dtbM.Rows.Count
        ReDim strKey(8)
        For i = 0 To intRows - 1

            rowS = dtbM.Rows(i)

            ' The class is not in the purchase line; it comes from the product master by store and
            ' JAN code. A new row repeats the lookup, so each new row costs two reads.
            strKey(0) = FncHinban_Kubn_Get(CInt(rowS("TENPO")), CLng(rowS("JAN")))
            strKey(1) = CInt(rowS("MAKER"))
            strKey(2) = CStr(rowS("HINBAN"))
            strKey(3) = CInt(rowS("HSDATE"))
            strKey(4) = CInt(rowS("HDENP"))
            strKey(5) = 0
            strKey(6) = CInt(rowS("S_DATE"))
            strKey(7) = CInt(rowS("DENP"))
            strKey(8) = 0
            rowSEARCH = gdtbSub_S.Rows.Find(strKey)

            If rowSEARCH Is Nothing Then
                rowSEARCH = gdtbSub_S.NewRow

                rowSEARCH("SHINKUBN") = FncHinban_Kubn_Get(CInt(rowS("TENPO")), CLng(rowS("JAN")))
                rowSEARCH("SMAKER") = CInt(rowS("MAKER"))
                rowSEARCH("SHINBAN") = CStr(rowS("HINBAN"))
                rowSEARCH("SHDATE") = CInt(rowS("HSDATE"))
                rowSEARCH("SHDENP") = CInt(rowS("HDENP"))
                rowSEARCH("SHGYO") = 0
                rowSEARCH("SDATE") = CInt(rowS("S_DATE"))
                rowSEARCH("SDENP") = CInt(rowS("DENP"))
                rowSEARCH("SGYO") = 0

                rowSEARCH("SNAME") = Fnc品番名称(CInt(rowS("MAKER")), CStr(rowS("HINBAN")))

                rowSEARCH("SUKIN") = CDec(rowS("UKIN"))
                rowSEARCH("SDKIN") = CDec(rowS("DKIN"))
                rowSEARCH("SKOSU") = CDec(rowS("KOSU"))

                gdtbSub_S.Rows.Add(rowSEARCH)
            Else

                rowSEARCH("SKOSU") = CDec(rowSEARCH("SKOSU")) + CDec(rowS("KOSU"))

            End If

        Next

    End Sub

    ''' <summary>
    ''' Item name from the shared gobjHinban for company, maker and item code; empty when not found.
    ''' </summary>
    Private Function Fnc品番名称(ByVal intMaker As Integer, ByVal strHinban As String) As String
        Dim strRET As String

        strRET = ""

        With gobjHinban
            .mintKAISYA = gintIni会社
            .mintMAKER = intMaker
            .mstrHINBAN = strHinban
            If .Fnc品番_Check = True Then
                strRET = .mstrHINBAN_NM
            End If
        End With

        Return strRET

    End Function

    ''' <summary>
    ''' Function key dispatcher for the print-range form, with one case per key slot set in Shown.
    ''' Keys 5 (preview), 6 (print), 7 (PDF) and 8 (CSV) share the same steps: check the input, read
    ''' the radio choices, fetch and merge the data, and go on only when mdecRec_Cnt is above 0.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        ' One report form is created per call and shown at most once, in the case chosen.
        Dim fomメニュー As New mFrmRptPrint
        Dim intRet As Integer
        Dim FrmFkey As FrmSK5033_設定

        With gFrmプリント範囲
            Select Case e
                ' Opens the settings dialog modally, then redraws the key bar.
                Case 17
                    FrmFkey = New FrmSK5033_設定
                    FrmFkey.ShowDialog()
                    FrmFkey = Nothing

                    Call .CntFP.cntsubFP_Disp(1)
                ' Copies the operator back from the print-range form so FormClosed saves it, then
                ' closes that form and this one.
                Case 1
                    '終了
                    glngIni担当者 = .glngIni担当者
                    .Close()

                    Me.Close()
                Case 12
                Case 5
                    '
                    '実行条件チェック
                    '
                    If fnc実行条件チェック() = True Then
                        '画面状態の把握
                        Call Sub条件把握()

                        'データの取得
                        Call Fncデータ取得実行()

                        ' gintPrintType tells the report form what to do: 1 here for preview, 2
                        ' for print and 3 after a PDF target is chosen.
                        If mdecRec_Cnt > 0 Then
                            '
                            'プレビュー処理
                            '
                            gintPrintType = 1
                            fomメニュー.ShowDialog()
                            fomメニュー.Dispose()
                            fomメニュー = Nothing

                        End If

                    End If

                Case 6
                    '
                    '実行条件チェック
                    '
                    If fnc実行条件チェック() = True Then
                        '画面状態の把握
                        Call Sub条件把握()

                        'データの取得
                        Call Fncデータ取得実行()

                        If mdecRec_Cnt > 0 Then
                            '印字処理中　を表示
                            With gobjCommDB
                                If (.FncGET_MSG(24, 24) = True) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            .CntFP.cntsubFP_Disp(5)
                            .CntFP.Refresh()

                            gintPrintType = 2
                            fomメニュー.ShowDialog()
                            fomメニュー.Dispose()
                            fomメニュー = Nothing

                            With gobjCommDB
                                If (.FncGET_MSG(25, 25) = True) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            .CntFP.cntsubFP_Disp(5)
                            .CntFP.Refresh()
                        End If

                    End If
                Case 7
                    '
                    '実行条件チェック
                    '
                    If fnc実行条件チェック() = True Then
                        '画面状態の把握
                        Call Sub条件把握()

                        'データの取得
                        Call Fncデータ取得実行()

                        If mdecRec_Cnt > 0 Then

                            'PDF出力中　を表示
                            With gobjCommDB
                                If (.FncGET_MSG(28, 28) = True) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' subPDFFile_Out asks for the target file; only status 0 goes on to
                            ' the report form.
                            intRet = subPDFFile_Out()

                            If intRet = 0 Then
                                '
                                'プレビュー処理
                                '
                                gintPrintType = 3
                                fomメニュー.ShowDialog()
                                fomメニュー.Dispose()
                                fomメニュー = Nothing

                            End If
                        Else
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If

                    End If
                Case 8
                    '
                    '実行条件チェック
                    '
                    If fnc実行条件チェック() = True Then
                        '画面状態の把握
                        Call Sub条件把握()

                        'データの取得
                        Call Fncデータ取得実行()

                        ' CSV output reads gdtbMain directly, without the report form.
                        If mdecRec_Cnt > 0 Then
                            Call subＣＳＶ書出処理()

                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)

                        End If
                    End If

            End Select
        End With
        e = 0

    End Sub

    ''' <summary>
    ''' Blocks a run when the print-range form reports an input error (message 17) or the item field
    ''' holds 0 (messages 105 and 80 joined). CInt expects the field to hold numeric text.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲
            If .mblnERR_On = True Then
                'エラーメッセージ
                With gobjCommDB
                    If (.FncGET_MSG(17, 17) = True) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
            If CInt(.txt部門From.Text) = 0 Then

                'エラーメッセージ
                With gobjCommDB
                    If (.FncGET_MSG(105, 80) = True) Then

                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1 + .mstrMsg_2
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)

                fnc実行条件チェック = False
                Exit Function
            End If

        End With

    End Function

    ''' <summary>
    ''' Copies the two radio groups into globals: rbn2_1 gives gintType_S 0, otherwise 1, and rbn1_1
    ''' gives gintType_M 0, otherwise 1; the gintRbn values are 1 and 2. gintType_S picks the order
    ''' date filter and delivery date column, and gintType_M decides whether last month's orders are
    ''' fetched too.
    ''' </summary>
    Private Sub Sub条件把握()


        With gFrmプリント範囲
            If .rbn2_1.Checked = True Then
                gintType_S = 0
                gintRbn2_Type = 1
            Else
                gintType_S = 1
                gintRbn2_Type = 2
            End If
            If .rbn1_1.Checked = True Then
                gintType_M = 0
                gintRbn1_Type = 1
            Else
                gintType_M = 1
                gintRbn1_Type = 2
            End If


        End With

    End Sub

    ''' <summary>
    ''' Sets the store, item and season filters on the monitor form before each fetch, after
    ''' subPara_new has reset its parameters. An item with flag 0 gets no filter. Flags 10 and 11
    ''' copy the free selection lists, and other flags use the From/To text.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrmモニター明細
            If gudt項目Data(1).mintFlag <> 0 Then

                ' Processing store 99999 leaves the store open to choice; any other value fixes
                ' the filter to that one store, e.g. 12 gives 12 to 12.
                If gintIni処理店舗 = 99999 Then
                    '
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        Call sub店舗_範囲_To_集計()                                 '選択

                    Else
                        ' From 0 with To 99999 or more is the full range, so the store filter is
                        ' switched off.
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            '何もしない
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)

                        End If
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗

                End If
            End If

            ' Item filter in parameter 6. From 0 with To 9999 or more adds none. ToTxtFlag 1 uses
            ' the range; otherwise From is used alone, so From 12 and To 40 with flag 0 gives 12
            ' to 12.
            If gudt項目Data(6).mintFlag <> 0 Then
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                    Call sub部門_範囲_To_集計()                                 '選択

                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                        '何もしない
                    Else
                        '
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If
                    End If
                End If
            End If
            ' Season filter in parameter 30, by the same rules with 999 as the top.
            If gudt項目Data(19).mintFlag <> 0 Then
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                    Call sub季節_範囲_To_集計()                                 '選択

                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                        '何もしない
                    Else
                        '
                        .gPara基本(30).blnWhereFlag = True
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(30).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(30).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(30).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(30).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the codes of the selected stores from the store selection form into the monitor form,
    ''' packed from index 0, and sets the count. With four stores where 1 and 3 are selected, the
    ''' array holds their two codes and the count is 2. With none selected, the array is empty and
    ''' the count is 0.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim intI As Integer
        Dim intDisp As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrmモニター明細
            intDisp = -1
            .gPara基本(3).blnWhereFlag = True

            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For intI = 0 To intMax - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                    intDisp = intDisp + 1
                    .mintTENPO_Free_MAX = intDisp + 1
                    ReDim Preserve .mudtTENPO_SET(intDisp)
                    .mudtTENPO_SET(intDisp) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd
                End If

            Next
        End With

    End Sub

    ''' <summary>
    ''' Same packing for the selected departments, into the monitor form's department list.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()
        Dim intI As Integer
        Dim intDisp As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrmモニター明細
            intDisp = -1
            .gPara基本(6).blnWhereFlag = True


            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For intI = 0 To intMax - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True Then
                    intDisp = intDisp + 1
                    .mintBUMON_Free_MAX = intDisp + 1
                    ReDim Preserve .mudtBUMON_SET(intDisp)
                    .mudtBUMON_SET(intDisp) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd
                End If

            Next
        End With
    End Sub
    Private Sub sub仕入先_範囲_To_集計()
        Dim intI As Integer
        Dim intDisp As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrmモニター明細
            intDisp = -1
            .gPara基本(7).blnWhereFlag = True


            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True
            For intI = 0 To intMax - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).blnSEL = True Then
                    intDisp = intDisp + 1
                    .mintSIIRE_Free_MAX = intDisp + 1
                    ReDim Preserve .mudtSIIRE_SET(intDisp)
                    .mudtSIIRE_SET(intDisp) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).intCd
                End If

            Next
        End With


    End Sub
    Private Sub subメーカー_範囲_To_集計()
        Dim intI As Integer
        Dim intDisp As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrmモニター明細
            intDisp = -1
            .gPara基本(8).blnWhereFlag = True


            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True
            For intI = 0 To intMax - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).blnSEL = True Then
                    intDisp = intDisp + 1
                    .mintMAKER_Free_MAX = intDisp + 1
                    ReDim Preserve .mudtMAKER_SET(intDisp)
                    .mudtMAKER_SET(intDisp) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).intCd
                End If

            Next
        End With

    End Sub
    ''' <summary>
    ''' Same packing for the selected seasons; their filter is parameter 30.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        Dim intI As Integer
        Dim intDisp As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrmモニター明細
            intDisp = -1
            .gPara基本(30).blnWhereFlag = True


            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True
            For intI = 0 To intMax - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).blnSEL = True Then
                    intDisp = intDisp + 1
                    .mintKISETU_Free_MAX = intDisp + 1
                    ReDim Preserve .mudtKISETU_SET(intDisp)
                    .mudtKISETU_SET(intDisp) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).intCd
                End If

            Next
        End With
    End Sub

    ''' <summary>
    ''' Asks for a PDF target through the shared file helper and returns its status. The dialog
    ''' starts in the configured PDF folder, with the title and program ID as the file name. Status
    ''' 0 shows message 29, and 1, 2 and other values show 22, 23 and 20.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim intDa_ret As Integer

        'タイトル設定
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "ＰＤＦ書出し"

        '初期パス
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        'デフォルトファイル名
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "_" + gstrPGMID + ".PDF"
        'タイプ複数可（ ｜（パイプ）で区切る）
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        'チェックタイプ　.が必要
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"


        gobjCommDB.pfcCSV_Write_Main()

        intDa_ret = gobjCommDB.mintCSV_Write_Status

        '①ファイルオープン
        If intDa_ret = 0 Then
            With gobjCommDB
                If (.FncGET_MSG(29, 29) = True) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intDa_ret = 1 Then
            With gobjCommDB
                If (.FncGET_MSG(22, 22) = True) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        ElseIf intDa_ret = 2 Then
            With gobjCommDB
                If (.FncGET_MSG(23, 23) = True) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        Else
            With gobjCommDB
                If (.FncGET_MSG(20, 20) = True) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        End If
        subPDFFile_Out = intDa_ret

    End Function


    ''' <summary>
    ''' Runs the whole fetch behind a six-step progress bar: month ranges from the entered date,
    ''' orders, purchases and the merge. When rows result, it sorts gdtbMain and marks item runs;
    ''' with none, it shows message 15 and returns focus to an input field. The result is False only
    ''' when a step returns False.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean

        Dim strSort As String
        Dim intDate As Integer
        Dim dtbSort As DataTable
        Dim dtvMain As DataView
        Dim rowvMain As DataRowView

        strSort = ""
        Fncデータ取得実行 = True
        '
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 6 '全件数
            .CntFP.mcntFPintPbar(1) = 0 '何件目
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            '
            intDate = Replace(.txt日付From.Text, "/", "")
            intHinkubn_Back = 0
            intHinban_Count = 0

            gdtbMain.Clear()

            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            ' The month ranges must be known before the fetches, which read gintDate_S,
            ' gintDate_E, gintDate_SS and gintDate_SE.
            Call Sub日付範囲取得(intDate)

            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)
            Fncデータ取得実行 = Fnc発注データ取得()
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)

            ' Each later step runs only when the previous one returned True.
            If Fncデータ取得実行 = True Then
                Fncデータ取得実行 = Fnc仕入データ取得()
            End If

            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            If Fncデータ取得実行 = True Then
                Fncデータ取得実行 = FncSub_To_main()
            End If

        End With
        'データの取得 
        If Fncデータ取得実行 = True Then
            ' The merged row count replaces the sum of fetched line counts, so Out tests the rows
            ' that will actually be output.
            mdecRec_Cnt = gdtbMain.Rows.Count

            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If (.FncGET_MSG(15, 15) = True) Then
                        MsgBox(.mstrMsg_1)
                        If gFrmプリント範囲.txt店舗From.Enabled = True Then
                            gFrmプリント範囲.txt店舗From.Focus()
                        Else
                            gFrmプリント範囲.txt日付From.Focus()
                        End If
                        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                    End If
                End With
            Else
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 5
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                ' Report order: class group, delivery date, maker, item, then the order and
                ' purchase keys. Purchase-only rows have delivery date 0, so they come first
                ' within their class group.
                strSort = "HINKUBN , HNDATE , MAKER , HINBAN , HDATE , HDENP , HGYO ,  SDATE , SDENP , SGYO"
                dtvMain = gdtbMain.DefaultView
                ' Clone copies the columns and key but no rows. Importing in view order gives a
                ' table whose row positions follow the sort, which the index loops in
                ' SubHinban_Check and fncCSV_Write_Item rely on; gdtbMain then refers to the new
                ' table.
                dtbSort = gdtbMain.Clone

                dtvMain.Sort = strSort

                For Each rowvMain In dtvMain
                    dtbSort.ImportRow(rowvMain.Row)
                Next
                gdtbMain.Clear()
                gdtbMain = dtbSort
                Call SubHinban_Check()

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 6
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            End If

        End If

        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gFrmプリント範囲.CntFP.Refresh()

    End Function

    ''' <summary>
    ''' Sets HINFLAG to 1 on each row whose class, maker or item differs from the row before, and 0
    ''' otherwise; the rows must already be sorted. E.g. (10, 5, A), (10, 5, A), (30, 5, A) give 1,
    ''' 0, 1. The first row always gets 1, since every class in gdtbMain is at least 1 while the
    ''' starting value is 0.
    ''' </summary>
    Private Sub SubHinban_Check()
        Dim intHinKubn As Integer
        Dim intHinKubnBefore As Integer
        Dim intMaker As Integer
        Dim intMakerBefore As Integer
        Dim strHinban As String
        Dim strHinbanBefore As String
        Dim intMaxRow As Integer
        Dim intI As Integer
        Dim row As DataRow

        intMaxRow = gdtbMain.Rows.Count
        intHinKubnBefore = 0
        intMakerBefore = 0
        strHinbanBefore = ""

        For intI = 0 To intMaxRow - 1

            row = gdtbMain.Rows(intI)
            intHinKubn = row.Item("HINKUBN")
            intMaker = row.Item("MAKER")
            strHinban = row.Item("HINBAN")

            If intHinKubn = intHinKubnBefore Then
                If intMaker = intMakerBefore Then
                    If strHinban = strHinbanBefore Then
                        row.Item("HINFLAG") = 0
                    Else
                        row.Item("HINFLAG") = 1

                    End If

                Else
                    row.Item("HINFLAG") = 1

                End If

            Else
                row.Item("HINFLAG") = 1

            End If
            '
            intHinKubnBefore = intHinKubn
            intMakerBefore = intMaker
            strHinbanBefore = strHinban

        Next


    End Sub
    ''' <summary>
    ''' Fills gdtbSub_H with this month's orders and, when chosen, last month's, then replaces it
    ''' with a copy sorted in the merge's key order.
    ''' </summary>
    Private Function Fnc発注データ取得() As Boolean
        Dim strSort As String
        Dim dtbSort As DataTable
        Dim dtvMain As DataView
        Dim rowvMain As DataRowView

        Fnc発注データ取得 = True

        strSort = ""
        ' Must match the comparison order in Sub発注_Or_仕入: class, maker, item, then date and slip.
        strSort = "HHINKUBN , HMAKER , HHINBAN , HDATE , HDENP , HGYO "

        gdtbSub_H.Clear()

        If Fnc発注データ取得_当月() = True Then
            If Fnc発注データ取得_前月() = True Then


                dtvMain = gdtbSub_H.DefaultView
                dtbSort = gdtbSub_H.Clone

                dtvMain.Sort = strSort

                For Each rowvMain In dtvMain
                    dtbSort.ImportRow(rowvMain.Row)
                Next
                gdtbSub_H.Clear()
                gdtbSub_H = dtbSort

            Else
                Fnc発注データ取得 = False
            End If

        Else
            Fnc発注データ取得 = False
        End If

    End Function

    ''' <summary>
    ''' Sets up the monitor form for this month's orders. subPara_new resets the parameters and the
    ''' common filters are added. The date filter goes to parameter 26 or 34, by gintType_S, over
    ''' gintDate_S to gintDate_E, and the listed output columns are requested. ShowDialog fills
    ''' gdtbOutTableM, which is then counted and loaded into gdtbSub_H.
    ''' </summary>
    Private Function Fnc発注データ取得_当月() As Boolean

        Fnc発注データ取得_当月 = True

        With gFrmモニター明細
            '共通パラメーター設定
            Call .subPara_new()

            .gintBaraType = 0                                           '明細データを使用する場合はセット

            .gintTABLE = 33                                             '売上日計の場合、集計処理なしならセット

            .gblnGeT明細 = True                                          '明細データを使用する場合はセット

            Call sub集計明細_共通項目作成()
            If gintType_S = 0 Then
                .gPara基本(26).blnWhereFlag = True
                .gPara基本(26).lngFrom = gintDate_S
                .gPara基本(26).lngTo = gintDate_E
            Else
                .gPara基本(34).blnWhereFlag = True
                .gPara基本(34).lngFrom = gintDate_S
                .gPara基本(34).lngTo = gintDate_E

            End If

            ' Output columns are requested by number; the columns they yield must include the
            ' names subdtbM_To_Sub_H reads.
            .gPara取得M(39).blnGetFlag = True
            .gPara取得M(2).blnGetFlag = True
            .gPara取得M(6).blnGetFlag = True
            .gPara取得M(7).blnGetFlag = True
            .gPara取得M(8).blnGetFlag = True

            .gPara取得M(11).blnGetFlag = True
            .gPara取得M(18).blnGetFlag = True
            .gPara取得M(20).blnGetFlag = True
            .gPara取得M(22).blnGetFlag = True
            .gPara取得M(25).blnGetFlag = True

            .gPara取得M(38).blnGetFlag = True
            .gPara取得M(50).blnGetFlag = True

            .gPara取得M(17).blnGetFlag = True
            .gPara取得M(21).blnGetFlag = True
            .gPara取得M(23).blnGetFlag = True


            ' Cleared first so only this run's lines are counted and loaded.
            .gdtbOutTableM.Clear()

            .ShowDialog()

            ' The fetched line count is added here and later replaced by the merged row count.
            mdecRec_Cnt = mdecRec_Cnt + .gdtbOutTableM.Rows.Count

            Call subdtbM_To_Sub_H(.gdtbOutTableM)
        End With

    End Function
    ''' <summary>
    ''' Same as the current-month fetch, but over gintDate_SS to gintDate_SE with gblnSIENDDATE set,
    ''' and only when gintType_M is 1. Its lines go into the same gdtbSub_H, so a key already
    ''' present adds its quantity.
    ''' </summary>
    Private Function Fnc発注データ取得_前月() As Boolean

        Fnc発注データ取得_前月 = True

        If gintType_M = 1 Then
            With gFrmモニター明細
                '共通パラメーター設定
                Call .subPara_new()

                .gintBaraType = 0                                           '明細データを使用する場合はセット

                .gintTABLE = 33                                             '売上日計の場合、集計処理なしならセット

                .gblnGeT明細 = True                                          '明細データを使用する場合はセット
                .gblnSIENDDATE = True

                Call sub集計明細_共通項目作成()
                If gintType_S = 0 Then
                    .gPara基本(26).blnWhereFlag = True
                    .gPara基本(26).lngFrom = gintDate_SS
                    .gPara基本(26).lngTo = gintDate_SE
                Else
                    .gPara基本(34).blnWhereFlag = True
                    .gPara基本(34).lngFrom = gintDate_SS
                    .gPara基本(34).lngTo = gintDate_SE

                End If

                .gPara取得M(39).blnGetFlag = True
                .gPara取得M(2).blnGetFlag = True
                .gPara取得M(6).blnGetFlag = True
                .gPara取得M(7).blnGetFlag = True
                .gPara取得M(8).blnGetFlag = True

                .gPara取得M(11).blnGetFlag = True
                .gPara取得M(18).blnGetFlag = True
                .gPara取得M(20).blnGetFlag = True
                .gPara取得M(22).blnGetFlag = True
                .gPara取得M(25).blnGetFlag = True

                .gPara取得M(38).blnGetFlag = True
                .gPara取得M(50).blnGetFlag = True

                .gPara取得M(17).blnGetFlag = True
                .gPara取得M(21).blnGetFlag = True
                .gPara取得M(23).blnGetFlag = True


                .gdtbOutTableM.Clear()

                .ShowDialog()

                mdecRec_Cnt = mdecRec_Cnt + .gdtbOutTableM.Rows.Count

                Call subdtbM_To_Sub_H(.gdtbOutTableM)
            End With
        End If

    End Function

    ''' <summary>
    ''' Fills gdtbSub_S with the purchases and replaces it with a copy sorted in the merge's key
    ''' order.
    ''' </summary>
    Private Function Fnc仕入データ取得() As Boolean
        Dim strSort As String
        Dim dtbSort As DataTable
        Dim dtvMain As DataView
        Dim rowvMain As DataRowView

        Fnc仕入データ取得 = True

        strSort = ""
        ' Class, maker and item, then the answered order's date, slip and line, then the
        ' purchase's own. The first five must follow the order table's sort for the merge to pair
        ' rows.
        strSort = "SHINKUBN , SMAKER , SHINBAN , SHDATE , SHDENP , SHGYO ,  SDATE , SDENP , SGYO"

        gdtbSub_S.Clear()

        If Fnc仕入データ取得_Go() = True Then

            dtvMain = gdtbSub_S.DefaultView
            dtbSort = gdtbSub_S.Clone

            dtvMain.Sort = strSort

            For Each rowvMain In dtvMain
                dtbSort.ImportRow(rowvMain.Row)
            Next
            gdtbSub_S.Clear()
            gdtbSub_S = dtbSort

        Else
            Fnc仕入データ取得 = False
        End If

    End Function

    ''' <summary>
    ''' Sets up the monitor form with table 36 and the common filters, and limits parameter 1 to
    ''' gintDate_S to gintDate_E. After ShowDialog the result is loaded into gdtbSub_S. Purchases
    ''' cover this month only, whatever gintType_M says.
    ''' </summary>
    Private Function Fnc仕入データ取得_Go() As Boolean

        Fnc仕入データ取得_Go = True

        With gFrmモニター明細
            '共通パラメーター設定
            Call .subPara_new()

            .gintBaraType = 0                                           '明細データを使用する場合はセット

            .gintTABLE = 36

            .gblnGeT明細 = True                                          '明細データを使用する場合はセット

            Call sub集計明細_共通項目作成()

            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gintDate_S
            .gPara基本(1).lngTo = gintDate_E

            .gPara取得M(41).blnGetFlag = True
            .gPara取得M(13).blnGetFlag = True
            .gPara取得M(2).blnGetFlag = True
            .gPara取得M(9).blnGetFlag = True
            .gPara取得M(10).blnGetFlag = True
            .gPara取得M(20).blnGetFlag = True

            .gPara取得M(24).blnGetFlag = True
            .gPara取得M(21).blnGetFlag = True

            .gPara取得M(50).blnGetFlag = True
            .gPara取得M(51).blnGetFlag = True

            .gPara取得M(52).blnGetFlag = True
            .gPara取得M(3).blnGetFlag = True
            .gPara取得M(15).blnGetFlag = True

            .gdtbOutTableM.Clear()


            .ShowDialog()

            mdecRec_Cnt = mdecRec_Cnt + .gdtbOutTableM.Rows.Count

            Call subdtbM_To_Sub_S(.gdtbOutTableM)
        End With


    End Function


    '''''基準年月日の処理
    ' ''''処理年月日によって決定する

    Private Sub Sub日付範囲取得(ByVal intDate As Integer)
        Dim datBase As DateTime
        Dim datBase_Pre As DateTime
        Dim intBase_Pre As Integer
        Dim strBase As String

        ' The eight-digit date is masked to yyyy/MM/dd text, parsed, and moved back one month.
        ' AddMonths keeps the day unless the earlier month is shorter, in which case it uses that
        ' month's last day.
        strBase = Format(intDate, "0000/00/00")
        datBase = CDate(strBase)
        datBase_Pre = datBase.AddMonths(-1)
        intBase_Pre = Format(datBase_Pre, "yyyyMMdd")


        ' One object computes both ranges: first for the entered date into gintDate_S and
        ' gintDate_E, then for the date one month earlier into gintDate_SS and gintDate_SE. Week
        ' start, period start and closing day are set once and serve both.
        With gobj日付管理
            .mint週開始 = gintIni週開始曜日
            .mint期首 = gint期首
            .mint締日 = gint締日
            .mintStartDate = intDate
            .mintEndDate = intDate
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()
            gintDate_S = .mintStart月日付
            gintDate_E = .mintEnd月日付

            .mintStartDate = intBase_Pre
            .mintEndDate = intBase_Pre
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()
            gintDate_SS = .mintStart月日付
            gintDate_SE = .mintEnd月日付
        End With

    End Sub


#End Region

End Class
