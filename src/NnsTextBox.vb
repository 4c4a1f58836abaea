Namespace NnsTextBox

    ''' <summary>
    ''' 範囲画面の入力ボックス。数字のボックスは数字だけ、日付のボックスは数字と / だけを受け付ける。
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

        ''' <summary>0 文字 / 1 数字 / 2 日付</summary>
        Public mintNnsType As Integer

        ''' <summary>
        ''' Control characters such as Backspace always pass, so editing keys keep working. Setting
        ''' Handled drops the key, and type 0 or any other value filters nothing.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not Char.IsControl(e.KeyChar) Then
                Select Case mintNnsType
                    Case 1
                        e.Handled = Not Char.IsDigit(e.KeyChar)
                    Case 2
                        e.Handled = Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = "/"c)
                End Select
            End If
            ' Called after filtering, so KeyPress handlers still run and can see Handled.
            MyBase.OnKeyPress(e)
        End Sub

    End Class

End Namespace
