''' <summary>
''' 設定画面(Shift+F5)。帳票のプリンターを選び、画面定義の Xmlプリンター に残す。
''' 選択と保存は「範囲画面」の課題で作る。
''' </summary>
Public Class FrmSK5033_設定
    Inherits System.Windows.Forms.Form

End Class
