''' <summary>
''' ファンクションキーパネル。F1～F12 を上段、Shift+F1～F12(13～24)を下段に並べ、
''' メッセージ行と進捗バーを持つ。押されたボタンは cntFP_Click でキー番号を知らせる。
''' </summary>
Public Class CntFP
    Inherits UserControl

#Region "変数定義"
    ''' <summary>
    ''' Raised with the key number 1 to 24 taken from the button's Tag.
    ''' </summary>
    Public Event cntFP_Click(ByVal intKey As Integer)

    ''' <summary>
    ''' Index 0 is unused; 1 to 24 line up with the buttons. Nothing reaches the screen until
    ''' cntsubFP_Disp is called.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    ''' <summary>0 最大値 / 1 現在値</summary>
    Public mcntFPintPbar(1) As Integer

    Private mbtnKey(24) As Button
    Private mlblMsg As New Label
    Private mpbrBar As New ProgressBar
#End Region

    Public Sub New()
        Dim intI As Integer

        Dock = DockStyle.Bottom
        Height = 125
        mlblMsg.SetBounds(10, 4, 700, 22)
        mlblMsg.ForeColor = Color.Red
        mpbrBar.SetBounds(720, 4, 290, 20)
        Controls.Add(mlblMsg)
        Controls.Add(mpbrBar)
        For intI = 1 To 24
            mbtnKey(intI) = New Button
            ' Button n sits in column (n - 1) Mod 12 and row (n - 1) \ 12: key 13 (Shift+F1) lands
            ' in column 0 of the second row, at x 8, y 76.
            mbtnKey(intI).SetBounds(8 + ((intI - 1) Mod 12) * 84, 30 + ((intI - 1) \ 12) * 46, 80, 42)
            mbtnKey(intI).TabStop = False
            ' The Tag carries the key number that subKey_Click reads back.
            mbtnKey(intI).Tag = intI
            ' Buttons stay hidden until cntsubFP_Disp(1) finds a lower-line name for them.
            mbtnKey(intI).Visible = False
            AddHandler mbtnKey(intI).Click, AddressOf subKey_Click
            Controls.Add(mbtnKey(intI))
        Next
    End Sub

    ''' <summary>
    ''' ReDim resets every setting to its default (False, Nothing, empty colour); the caller refills
    ''' them and then calls cntsubFP_Disp.
    ''' </summary>
    Public Sub mcntFP_Init()
        ReDim mcntFPintF_FUNC(24)
        ReDim mcntFPstrL_NAME(24)
        ReDim mcntFPstrB_NAME(24)
        ReDim mcntFPcolBColor(24)
        ReDim mcntFPcolFColor(24)
        mcntFPstrMsg = ""
        ReDim mcntFPintPbar(1)
    End Sub

    ''' <summary>
    ''' 表示する。1 キー、5 メッセージ、6 進捗バー。
    ''' </summary>
    Public Sub cntsubFP_Disp(ByVal intType As Integer)
        Dim intI As Integer

        Select Case intType
            Case 1
                For intI = 1 To 24
                    mbtnKey(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                    ' Visibility depends only on the lower-line name; Len(Nothing) is 0, so a key
                    ' given only an upper name stays hidden.
                    mbtnKey(intI).Visible = Len(mcntFPstrB_NAME(intI)) > 0
                    mbtnKey(intI).BackColor = mcntFPcolBColor(intI)
                    mbtnKey(intI).ForeColor = mcntFPcolFColor(intI)
                    mbtnKey(intI).Enabled = mcntFPintF_FUNC(intI)
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
            Case 6
                ' Negative values clamp to 0 and the current value is held within 0 to Maximum, so
                ' the ProgressBar never rejects it: maximum 100 with current 150 shows 100.
                mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
        End Select
    End Sub

    Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent cntFP_Click(CInt(CType(sender, Button).Tag))
    End Sub

End Class
