''' <summary>
''' クラスマスタ。この帳票では接続と共通ＤＢを受け取るだけで検索はしない。
''' </summary>
Public Class ClsClass
    Inherits ClsMaster
End Class
