Namespace NnsTextBox

    ''' <summary>
    ''' 範囲画面の入力ボックス。
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

    End Class

End Namespace
