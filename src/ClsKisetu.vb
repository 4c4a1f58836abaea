''' <summary>
''' 季節(シーズン)マスタ(範囲画面のシーズン一覧)。
''' </summary>
Public Class ClsKisetu
    Inherits ClsMaster

    ''' <summary>
    ''' 会社の季節一覧(cd, name)をコード順に返す。
    ''' </summary>
    Public Function fnc季節_一覧(ByVal intKaisya As Integer) As DataTable
        Return fncTable_get("SELECT cd, name FROM kisetu WHERE kaisya = @p0 ORDER BY cd", intKaisya)
    End Function

End Class
