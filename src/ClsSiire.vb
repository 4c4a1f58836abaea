''' <summary>
''' 仕入先マスタ。この帳票では接続と共通ＤＢを受け取るだけで検索はしない。
''' </summary>
Public Class ClsSiire
    Inherits ClsMaster
End Class
