''' <summary>
''' マスタ検索画面。この帳票では接続を受け取るだけで開かない。
''' </summary>
Public Class FrmMs_Get
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handed in by the caller; no query in this form uses it.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection

End Class
