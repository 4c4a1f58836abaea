''' <summary>
''' レジマスタ。この帳票では接続と共通ＤＢを受け取るだけで検索はしない。
''' </summary>
Public Class ClsRegmf
    Inherits ClsMaster
End Class
