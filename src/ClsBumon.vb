''' <summary>
''' 部門(アイテム)マスタ(範囲画面のアイテム一覧)。
''' </summary>
Public Class ClsBumon
    Inherits ClsMaster

    ''' <summary>
    ''' 会社の部門一覧(cd, name)をコード順に返す。
    ''' </summary>
    Public Function fnc部門_一覧(ByVal intKaisya As Integer) As DataTable
        Return fncTable_get("SELECT cd, name FROM bumon WHERE kaisya = @p0 ORDER BY cd", intKaisya)
    End Function

End Class
