''' <summary>
''' 担当者マスタ(範囲画面の担当者変更で確認する)。
''' </summary>
Public Class ClsTanto
    Inherits ClsMaster

#Region "変数定義"
    Public mintKaisya As Integer
    Public mlngCd As Long
#End Region

    ''' <summary>
    ''' mintKaisya・mlngCd の担当者がいれば True。
    ''' </summary>
    Public Function fnc担当者_Check() As Boolean
        ' Only the existence of a row matters; the selected name is not read.
        Return fncRow_get("SELECT name FROM tanto WHERE kaisya = @p0 AND cd = @p1", mintKaisya, mlngCd) IsNot Nothing
    End Function

End Class
