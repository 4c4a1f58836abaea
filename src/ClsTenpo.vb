''' <summary>
''' 店舗マスタ(範囲画面の店舗一覧)。
''' </summary>
Public Class ClsTenpo
    Inherits ClsMaster

    ''' <summary>
    ''' 会社の店舗一覧(cd, name)をコード順に返す。
    ''' </summary>
    Public Function fnc店舗_一覧(ByVal intKaisya As Integer) As DataTable
        Return fncTable_get("SELECT cd, name FROM tenpo WHERE kaisya = @p0 ORDER BY cd", intKaisya)
    End Function

End Class
