''' <summary>
''' 区分マスタ。この帳票では接続と共通ＤＢを受け取るだけで検索はしない。
''' </summary>
Public Class ClsKmf
    Inherits ClsMaster
End Class
