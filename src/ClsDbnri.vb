''' <summary>
''' 大分類マスタ。この帳票では接続と共通ＤＢを受け取るだけで検索はしない。
''' </summary>
Public Class ClsDbnri
    Inherits ClsMaster
End Class
