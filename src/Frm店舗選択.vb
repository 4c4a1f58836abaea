''' <summary>
''' 店舗の自由選択一覧。
''' </summary>
Public Class Frm店舗選択
    Inherits Cnt自由選択

#Region "変数定義"
    ''' <summary>
    ''' This list uses its own entry structure, whose selection flag is named blnTSEL rather than
    ''' blnSEL, so code reading it must use that field.
    ''' </summary>
    Public Structure udtTENPO_SET
        Dim blnTSEL As Boolean
        Dim intCd As Integer
    End Structure
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As udtTENPO_SET = {}
#End Region

    ''' <summary>
    ''' Zero codes leave mintTenpo_Max at 0 and an empty array.
    ''' </summary>
    Protected Overrides Sub subSET_Copy()
        Dim intI As Integer

        mintTenpo_Max = mintCd.Length
        ReDim mudtTENPO_SET(mintTenpo_Max - 1)
        For intI = 0 To mintTenpo_Max - 1
            mudtTENPO_SET(intI).blnTSEL = mblnSEL(intI)
            mudtTENPO_SET(intI).intCd = mintCd(intI)
        Next
    End Sub

End Class
