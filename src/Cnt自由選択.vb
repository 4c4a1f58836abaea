''' <summary>
''' 自由選択一覧(チェック付きリスト)。マスタの一覧(cd, name)を並べ、チェックを選択フラグに写す。
''' 写し先(mudt…_SET・…_Max)は派生クラスごとの名前で持つ。
''' </summary>
Public MustInherit Class Cnt自由選択
    Inherits CheckedListBox

#Region "変数定義"
    ''' <summary>店舗以外の一覧の選択フラグ</summary>
    Public Structure udtSEL_SET
        Dim blnSEL As Boolean
        Dim intCd As Integer
    End Structure

    ''' <summary>
    ''' Parallel to Items, one code and flag per entry; they start empty so subSET_Copy has valid
    ''' arrays before any list is set.
    ''' </summary>
    Protected mintCd() As Integer = {}
    Protected mblnSEL() As Boolean = {}
#End Region

    Public Sub New()
        CheckOnClick = True
        MultiColumn = True
        ColumnWidth = 150
        IntegralHeight = False
    End Sub

    ''' <summary>
    ''' 一覧をセットする。チェックはすべて外れる。
    ''' </summary>
    Public Sub subList_Set(ByVal dtb As DataTable)
        Dim intI As Integer

        Items.Clear()
        ' An empty table gives ReDim(-1), which makes zero-length arrays.
        ReDim mintCd(dtb.Rows.Count - 1)
        ReDim mblnSEL(dtb.Rows.Count - 1)
        For intI = 0 To dtb.Rows.Count - 1
            ' cd must convert to Integer; each item reads as the code, a space, then the name.
            mintCd(intI) = CInt(dtb.Rows(intI)("cd"))
            Items.Add(mintCd(intI) & " " & CStr(dtb.Rows(intI)("name")))
        Next
        ' The new flag array is all False, so the derived class's flags are cleared along with the
        ' list.
        Call subSET_Copy()
    End Sub

    ''' <summary>
    ''' チェックをすべて外す(中止)。
    ''' </summary>
    Public Sub subList_Clear()
        Dim intI As Integer

        For intI = 0 To Items.Count - 1
            ' Each SetItemChecked raises ItemCheck, so OnItemCheck updates mblnSEL and the derived
            ' flags for every item.
            SetItemChecked(intI, False)
        Next
    End Sub

    Protected Overrides Sub OnItemCheck(ByVal ice As ItemCheckEventArgs)
        MyBase.OnItemCheck(ice)
        ' ItemCheck fires before the check state changes, so NewValue, not the current state,
        ' gives the new selection.
        mblnSEL(ice.Index) = (ice.NewValue = CheckState.Checked)
        Call subSET_Copy()
    End Sub

    ''' <summary>
    ''' mintCd・mblnSEL を派生クラスの選択フラグへ写す。
    ''' </summary>
    Protected MustOverride Sub subSET_Copy()

End Class
