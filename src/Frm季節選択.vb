''' <summary>
''' シーズンの自由選択一覧。
''' </summary>
Public Class Frm季節選択
    Inherits Cnt自由選択

#Region "変数定義"
    Public mintKisetu_Max As Integer
    Public mudtKISETU_SET() As udtSEL_SET = {}
#End Region

    ''' <summary>
    ''' Sets mintKisetu_Max to the code count, then pairs each code in mintCd with the selection
    ''' flag at the same index of mblnSEL.
    ''' </summary>
    Protected Overrides Sub subSET_Copy()
        Dim intI As Integer

        mintKisetu_Max = mintCd.Length
        ReDim mudtKISETU_SET(mintKisetu_Max - 1)
        For intI = 0 To mintKisetu_Max - 1
            mudtKISETU_SET(intI).blnSEL = mblnSEL(intI)
            mudtKISETU_SET(intI).intCd = mintCd(intI)
        Next
    End Sub

End Class
