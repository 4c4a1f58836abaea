''' <summary>
''' アイテム(部門)の自由選択一覧。
''' </summary>
Public Class Frm部門選択
    Inherits Cnt自由選択

#Region "変数定義"
    ''' <summary>
    ''' Same layout as the shop list's entry, but the flag field is named blnBSEL.
    ''' </summary>
    Public Structure udtBUMON_SET
        Dim blnBSEL As Boolean
        Dim intCd As Integer
    End Structure
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As udtBUMON_SET = {}
#End Region

    ''' <summary>
    ''' ReDim without Preserve discards the previous entries, so each call refills mudtBUMON_SET
    ''' from scratch.
    ''' </summary>
    Protected Overrides Sub subSET_Copy()
        Dim intI As Integer

        mintBumon_Max = mintCd.Length
        ReDim mudtBUMON_SET(mintBumon_Max - 1)
        For intI = 0 To mintBumon_Max - 1
            mudtBUMON_SET(intI).blnBSEL = mblnSEL(intI)
            mudtBUMON_SET(intI).intCd = mintCd(intI)
        Next
    End Sub

End Class
