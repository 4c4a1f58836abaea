''' <summary>
''' 明細取得画面。呼び出し元がセットした条件(gPara基本)・取得項目(gPara取得M)・自由選択で
''' gintTABLE の明細を読み、gdtbOutTableM に入れて閉じる。
''' 検索の組み立てと実行は「データ取得とＣＳＶ出力」の課題で作る。
''' </summary>
Public Class Frmモニター明細
    Inherits System.Windows.Forms.Form

#Region "変数定義"
    Public Structure udtPara基本
        Dim blnWhereFlag As Boolean
        Dim lngFrom As Long
        Dim lngTo As Long
    End Structure

    Public Structure udtPara取得M
        Dim blnGetFlag As Boolean
    End Structure

    Public gcnnMate As NpgsqlConnection
    Public gintBaraType As Integer
    ''' <summary>33 発注明細 / 36 仕入明細</summary>
    Public gintTABLE As Integer
    Public gblnGeT明細 As Boolean
    ''' <summary>仕入が済んでいない発注だけ</summary>
    Public gblnSIENDDATE As Boolean
    Public gPara基本(40) As udtPara基本
    Public gPara取得M(60) As udtPara取得M
    Public gdtbOutTableM As New DataTable

    '自由選択(選ばれたコード)
    Public mudtTENPO_SET() As Integer
    Public mintTENPO_Free_MAX As Integer
    Public mblnTenpoFree As Boolean
    Public mudtBUMON_SET() As Integer
    Public mintBUMON_Free_MAX As Integer
    Public mblnBumonFree As Boolean
    Public mudtSIIRE_SET() As Integer
    Public mintSIIRE_Free_MAX As Integer
    Public mblnSiireFree As Boolean
    Public mudtMAKER_SET() As Integer
    Public mintMAKER_Free_MAX As Integer
    Public mblnMakerFree As Boolean
    Public mudtKISETU_SET() As Integer
    Public mintKISETU_Free_MAX As Integer
    Public mblnKisetuFree As Boolean
#End Region

    ''' <summary>
    ''' 条件・取得項目・自由選択をすべて消す。
    ''' </summary>
    Public Sub subPara_new()
        gintBaraType = 0
        gintTABLE = 0
        gblnGeT明細 = False
        gblnSIENDDATE = False
        ReDim gPara基本(40)
        ReDim gPara取得M(60)
        mudtTENPO_SET = {}
        mintTENPO_Free_MAX = 0
        mblnTenpoFree = False
        mudtBUMON_SET = {}
        mintBUMON_Free_MAX = 0
        mblnBumonFree = False
        mudtSIIRE_SET = {}
        mintSIIRE_Free_MAX = 0
        mblnSiireFree = False
        mudtMAKER_SET = {}
        mintMAKER_Free_MAX = 0
        mblnMakerFree = False
        mudtKISETU_SET = {}
        mintKISETU_Free_MAX = 0
        mblnKisetuFree = False
    End Sub

End Class
