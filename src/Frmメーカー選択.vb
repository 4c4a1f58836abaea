''' <summary>
''' ブランドの自由選択一覧。
''' </summary>
Public Class Frmメーカー選択
    Inherits Cnt自由選択

#Region "変数定義"
    Public mintmaker_Max As Integer
    Public mudtmaker_SET() As udtSEL_SET = {}
#End Region

    ''' <summary>
    ''' Copies the base class's parallel mintCd and mblnSEL arrays into mudtmaker_SET, one entry per
    ''' code. An empty mintCd gives ReDim(-1), which is an empty array.
    ''' </summary>
    Protected Overrides Sub subSET_Copy()
        Dim intI As Integer

        mintmaker_Max = mintCd.Length
        ReDim mudtmaker_SET(mintmaker_Max - 1)
        For intI = 0 To mintmaker_Max - 1
            mudtmaker_SET(intI).blnSEL = mblnSEL(intI)
            mudtmaker_SET(intI).intCd = mintCd(intI)
        Next
    End Sub

End Class
