''' <summary>
''' 仕入先の自由選択一覧。
''' </summary>
Public Class Frm仕入選択
    Inherits Cnt自由選択

#Region "変数定義"
    Public mintSiire_Max As Integer
    Public mudtSiire_SET() As udtSEL_SET = {}
#End Region

    ''' <summary>
    ''' Rebuilds mudtSiire_SET from mintCd and mblnSEL index by index, so mblnSEL must be at least
    ''' as long as mintCd or the copy throws.
    ''' </summary>
    Protected Overrides Sub subSET_Copy()
        Dim intI As Integer

        mintSiire_Max = mintCd.Length
        ReDim mudtSiire_SET(mintSiire_Max - 1)
        For intI = 0 To mintSiire_Max - 1
            mudtSiire_SET(intI).blnSEL = mblnSEL(intI)
            mudtSiire_SET(intI).intCd = mintCd(intI)
        Next
    End Sub

End Class
