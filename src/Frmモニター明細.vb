''' <summary>
''' 明細取得画面。開くと呼び出し元がセットした条件(gPara基本)・取得項目(gPara取得M)・自由選択で
''' gintTABLE の明細を読み、gdtbOutTableM に入れて閉じる。
''' </summary>
Public Class Frmモニター明細
    Inherits System.Windows.Forms.Form

#Region "変数定義"
    ''' <summary>
    ''' One entry per condition number. blnWhereFlag turns the condition on, and lngFrom/lngTo bound
    ''' an inclusive BETWEEN when no free selection applies.
    ''' </summary>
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
    ''' <summary>
    ''' Indices 0 to 40, but only the numbers that are keys of mdic条件 are ever read.
    ''' </summary>
    Public gPara基本(40) As udtPara基本
    ''' <summary>
    ''' Indices 0 to 60. Only numbers that also appear in fnc取得項目 for the current table produce a
    ''' column.
    ''' </summary>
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

    Private mlbl取得中 As New Label
#End Region

#Region "項目一覧"
    ''' <summary>
    ''' 取得項目(gPara取得M の番号)と列。33 発注明細(hachu)、36 仕入明細(siire)。
    ''' </summary>
    Private Function fnc取得項目(ByVal intTABLE As Integer) As Dictionary(Of Integer, String)
        ' Keys are gPara取得M numbers and differ per table; for example, S_DATE is number 6 for
        ' table 33 but number 3 for table 36.
        Select Case intTABLE
            Case 33
                Return New Dictionary(Of Integer, String) From {
                    {2, "TENPO"}, {6, "S_DATE"}, {7, "DENP"}, {8, "GYO"}, {11, "MAKER"}, {17, "UKINS"},
                    {18, "UKIN"}, {20, "HINBAN"}, {21, "KOSU"}, {22, "DKIN"}, {23, "DKINS"}, {25, "TAXKUBN"},
                    {38, "NDATE"}, {39, "HINKUBN2"}, {50, "NDATE1"}}
            Case 36
                Return New Dictionary(Of Integer, String) From {
                    {2, "TENPO"}, {3, "S_DATE"}, {9, "DENP"}, {10, "GYO"}, {13, "JAN"}, {15, "MAKER"},
                    {20, "HINBAN"}, {21, "KOSU"}, {24, "UKIN"}, {41, "DKIN"}, {50, "HSDATE"}, {51, "HDENP"},
                    {52, "KISETU"}}
        End Select
        Return New Dictionary(Of Integer, String)
    End Function

    ''' <summary>
    ''' 条件(gPara基本 の番号)と列。1 仕入日、3 店舗、6 アイテム、26 投入予定日、30 シーズン、34 製品上がり日。
    ''' </summary>
    Private mdic条件 As New Dictionary(Of Integer, String) From {
        {1, "S_DATE"}, {3, "TENPO"}, {6, "BUMON"}, {26, "NDATE"}, {30, "KISETU"}, {34, "NDATE1"}}
#End Region

    Public Sub New()
        Me.Text = "明細取得"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(260, 60)
        mlbl取得中.Text = "データを取得しています…"
        mlbl取得中.SetBounds(20, 20, 220, 22)
        Me.Controls.Add(mlbl取得中)
    End Sub

    ''' <summary>
    ''' 開くたびに(Shown は初回だけなので表示の変化で)取得して閉じる。
    ''' </summary>
    Private Sub Frmモニター明細_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires when the form is hidden, so the fetch runs only when it
        ' becomes visible.
        If Me.Visible Then
            ' BeginInvoke lets the form finish showing, and Refresh paints the label before the
            ' blocking query runs. Close then hands control back to the caller.
            Me.BeginInvoke(New MethodInvoker(
                Sub()
                    Me.Refresh()
                    Call sub明細取得()
                    Me.Close()
                End Sub))
        End If
    End Sub

    ''' <summary>
    ''' 取得項目の列を、会社・条件・自由選択・仕入未完了で絞って gdtbOutTableM に読む。
    ''' 失敗したときはメッセージを出し、表は空のままにする。
    ''' </summary>
    Private Sub sub明細取得()
        Dim dic取得 As Dictionary(Of Integer, String) = fnc取得項目(gintTABLE)
        Dim strSQL As New StringBuilder
        Dim intI As Integer

        ' Reset drops columns as well as rows, so columns from an earlier table or item set do not
        ' carry over.
        gdtbOutTableM.Reset()
        Using cmd As New NpgsqlCommand
            For intI = 0 To gPara取得M.Length - 1
                If gPara取得M(intI).blnGetFlag And dic取得.ContainsKey(intI) Then
                    ' Each column is read in lowercase and aliased to its quoted uppercase name,
                    ' so the DataTable column keeps that case. For example, flag 20 on table 33
                    ' gives SELECT hinban AS "HINBAN".
                    strSQL.Append(If(strSQL.Length = 0, "SELECT ", ", ")).Append(dic取得(intI).ToLower).Append(" AS """).Append(dic取得(intI)).Append("""")
                End If
            Next
            ' Any gintTABLE other than 33 reads siire. The company filter always comes first, so
            ' every later condition can begin with AND.
            strSQL.Append(If(gintTABLE = 33, " FROM hachu", " FROM siire")).Append(" WHERE kaisya = @kaisya")
            cmd.Parameters.AddWithValue("kaisya", gintIni会社)
            For Each intNo As Integer In mdic条件.Keys
                ' Only condition numbers listed in mdic条件 are checked; flags set on other gPara基本
                ' entries are ignored.
                If gPara基本(intNo).blnWhereFlag Then
                    Call sub条件_追加(cmd, strSQL, intNo, fnc自由選択(intNo))
                End If
            Next
            If gblnSIENDDATE Then
                strSQL.Append(" AND siend_date = 0")
            End If

            ' gcnnMate must be set by the caller. The adapter's Fill opens and closes the
            ' connection itself if it is closed.
            cmd.Connection = gcnnMate
            cmd.CommandText = strSQL.ToString
            Try
                Using da As New NpgsqlDataAdapter(cmd)
                    da.Fill(gdtbOutTableM)
                End Using
            Catch ex As Exception
                ' Discards anything partly filled, so after a failure the table is empty.
                gdtbOutTableM.Reset()
                ' The message appears only when FncGET_MSG(31, 31) returns True, showing mstrMsg_1
                ' followed by the exception text.
                If gobjCommDB.FncGET_MSG(31, 31) = True Then
                    MsgBox(gobjCommDB.mstrMsg_1 & vbCrLf & ex.Message)
                End If
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' 条件 intNo を足す。自由選択があれば選ばれたコードで(何も選ばれていなければ絞らない)、
    ''' 無ければ From～To で絞る。
    ''' </summary>
    Private Sub sub条件_追加(ByVal cmd As NpgsqlCommand, ByVal strSQL As StringBuilder, ByVal intNo As Integer, ByVal intSET() As Integer)
        ' intNo must be a key of mdic条件, or the lookup throws. Parameter names include intNo so
        ' that several conditions never clash.
        Dim strCol As String = mdic条件(intNo).ToLower

        ' Nothing means no free selection, so an inclusive range is used; for example, intNo 3
        ' gives AND tenpo BETWEEN @from3 AND @to3.
        If intSET Is Nothing Then
            strSQL.Append(" AND ").Append(strCol).Append(" BETWEEN @from").Append(intNo).Append(" AND @to").Append(intNo)
            cmd.Parameters.AddWithValue("from" & intNo, gPara基本(intNo).lngFrom)
            cmd.Parameters.AddWithValue("to" & intNo, gPara基本(intNo).lngTo)
        ElseIf intSET.Length > 0 Then
            ' A non-empty set becomes one array parameter; for example, codes {5, 7} for intNo 3
            ' give AND tenpo = ANY(@set3). An empty set adds nothing, so that condition does not
            ' filter.
            strSQL.Append(" AND ").Append(strCol).Append(" = ANY(@set").Append(intNo).Append(")")
            cmd.Parameters.AddWithValue("set" & intNo, intSET)
        End If
    End Sub

    ''' <summary>
    ''' 条件の自由選択(店舗 3・アイテム 6・シーズン 30)。使っていなければ Nothing。
    ''' </summary>
    Private Function fnc自由選択(ByVal intNo As Integer) As Integer()
        ' Only shop 3, item 6 and season 30 can use a free selection. Conditions 1, 26 and 34
        ' always fall through to From–To.
        Select Case intNo
            Case 3
                If mblnTenpoFree Then Return mudtTENPO_SET
            Case 6
                If mblnBumonFree Then Return mudtBUMON_SET
            Case 30
                If mblnKisetuFree Then Return mudtKISETU_SET
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' 条件・取得項目・自由選択をすべて消す。
    ''' </summary>
    Public Sub subPara_new()
        ' The form is one shared instance, so its fields keep their values between fetches; this
        ' restores them before a new set of conditions is entered.
        gintBaraType = 0
        gintTABLE = 0
        gblnGeT明細 = False
        gblnSIENDDATE = False
        ' ReDim without Preserve gives fresh arrays of the same size, with every flag False and
        ' every From/To set to 0.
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
