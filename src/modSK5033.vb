''' <summary>
''' 共通変数定義。フォーム・帳票・共通クラスが読み書きする g 変数をまとめる。
''' </summary>
Public Module modSK5033

#Region "共通オブジェクト"
    ''' <summary>
    ''' Module fields are created once, before the module is first used, and every form and report
    ''' shares that single instance of each object for the whole run.
    ''' </summary>
    Public gobjCommDB As New ClsCommDB
    Public gobjTenpo As New ClsTenpo
    Public gobjDbnri As New ClsDbnri
    Public gobjBunri As New ClsBunri
    Public gobjBumon As New ClsBumon
    Public gobjTanto As New ClsTanto
    Public gobjSiire As New ClsSiire
    Public gobjMaker As New ClsMaker
    Public gobjSyohn As New ClsSyohn
    Public gobjKmf As New ClsKmf
    Public gobjClass As New ClsClass
    Public gobjHinban As New ClsHinban
    Public gobjRegmf As New ClsRegmf
    Public gobjSystm As New ClsSystm
    Public gobj日付管理 As New Cls日付管理
    ''' <summary>
    ''' Forms here are single instances too, so values one use leaves on them are still there the
    ''' next time.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    ''' <summary>
    ''' Callers set its conditions and show it; it fills gdtbOutTableM and closes itself.
    ''' </summary>
    Public gFrmモニター明細 As New Frmモニター明細
    Public gFrmプリント範囲 As New Frmプリント範囲

    ''' <summary>共通接続。Load で未接続なら gobjCommDB が開いた接続に置き換える。</summary>
    Public mcnnMate As New NpgsqlConnection
#End Region

#Region "初期設定(Xml初期設定の写し)"
    ''' <summary>
    ''' Until these are assigned, numbers are 0 and strings are Nothing. gintIni会社 is the company
    ''' that every detail query filters on.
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
    Public gintIni処理店舗 As Integer
    ''' <summary>
    ''' Fallback printer for direct printing when gstrPrinterNm is empty or Nothing.
    ''' </summary>
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
#End Region

#Region "プログラム情報"
    ''' <summary>
    ''' Of this group, only gstrPGMID has an initial value; the rest stay 0 or Nothing until
    ''' assigned.
    ''' </summary>
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gstrPGMID As String = "SK5033"
    ''' <summary>
    ''' Used as the caption of the report print form.
    ''' </summary>
    Public gHeaderTitle As String
    ''' <summary>帳票のプリンター(画面定義の Xmlプリンター)。空なら gstrIniプリンター。</summary>
    Public gstrPrinterNm As String
    Public gint処理タイプ As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    ''' <summary>1 プレビュー / 2 印刷 / 3 PDF</summary>
    Public gintPrintType As Integer
#End Region

#Region "画面定義"
    ''' <summary>項目定義(画面定義の1項目)</summary>
    Public Structure udt項目Data
        ''' <summary>
        ''' A value-type structure, so reading an element of gudt項目Data into a variable copies it.
        ''' Changes to that copy must be written back to the array.
        ''' </summary>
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
        Dim mstrInitFrom As String
        Dim mstrInitTo As String
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    ''' <summary>チェックボックス・ラジオボックスのグループ定義(8個まで)</summary>
    Public Structure udtボックス項目Data
        ''' <summary>
        ''' Eight numbered slots, each with a flag, an X and Y position and a caption; only slot 1
        ''' also has a checked-state field.
        ''' </summary>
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
        Dim mblnchkNm1_Chk As Boolean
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
        Dim mblnchkNm7Flag As Boolean
        Dim mintchkNm7_X As Integer
        Dim mintchkNm7_Y As Integer
        Dim mstrchkNm7 As String
        Dim mblnchkNm8Flag As Boolean
        Dim mintchkNm8_X As Integer
        Dim mintchkNm8_Y As Integer
        Dim mstrchkNm8 As String
    End Structure

    ''' <summary>帳票ヘッダー名称(1～30)</summary>
    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty separate name fields rather than an array, so each slot is addressed by its field
        ''' name.
        ''' </summary>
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

    ''' <summary>起動引数(1～5)</summary>
    Public Structure udtCommandData
        Dim mstrCommand As String
    End Structure

    ''' <summary>
    ''' The bound in parentheses is the upper index, so this holds 25 item definitions, 0 to 24.
    ''' </summary>
    Public gudt項目Data(24) As udt項目Data
    ''' <summary>
    ''' Three check box groups, indices 0 to 2.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    ''' <summary>
    ''' Four radio button groups, indices 0 to 3.
    ''' </summary>
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    ''' <summary>
    ''' Five header sets, indices 0 to 4, each holding 30 names.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    ''' <summary>
    ''' Indices 0 to 5, so arguments 1 to 5 can be addressed by their own number.
    ''' </summary>
    Public gudtCommandData(5) As udtCommandData
#End Region

#Region "処理データ"
    ''' <summary>
    ''' Shared tables created once at module start; their contents stay until some code clears them.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbSub_H As New DataTable
    Public gdtbSub_S As New DataTable
    ''' <summary>0 投入予定日 / 1 製品上がり</summary>
    Public gintType_S As Integer
    ''' <summary>0 前月発注残 対象外 / 1 対象</summary>
    Public gintType_M As Integer
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gintDate_S As Integer
    Public gintDate_E As Integer
    Public gintDate_SS As Integer
    Public gintDate_SE As Integer
    Public intHinkubn_Back As Integer
    Public intHinban_Count As Integer
#End Region

#Region "出力キー色"
    ''' <summary>
    ''' Colour pairs for the display, immediate print, PDF and CSV output keys. Each B field
    ''' defaults to a light colour and each F field to black, and all are public, so any code can
    ''' change them at run time.
    ''' </summary>
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Wheat
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

End Module
