''' <summary>
''' ヘッダーパネル。0 タイトル、1 名称、2 バージョン、3～10 店舗・端末・担当者の見出しと値、
''' 11 プリンターを表示する。
''' </summary>
Public Class CntHP
    Inherits UserControl

#Region "変数定義"
    Public mcntHP_NAME(11) As String
    Private mlblName(11) As Label
#End Region

    Public Sub New()
        Dim intI As Integer

        Dock = DockStyle.Top
        Height = 80
        For intI = 0 To 11
            mlblName(intI) = New Label
            mlblName(intI).AutoSize = True
            Controls.Add(mlblName(intI))
        Next
        ' Only the title label has a fixed size and centred large bold text; the others size to
        ' their text.
        mlblName(0).AutoSize = False
        mlblName(0).Font = New Font(Font.FontFamily, 18, FontStyle.Bold)
        mlblName(0).TextAlign = ContentAlignment.MiddleCenter
        mlblName(0).SetBounds(250, 5, 500, 36)
        mlblName(1).Location = New Point(10, 12)
        mlblName(2).Location = New Point(880, 12)
        For intI = 3 To 10
            ' Labels 3 to 10 step 85 pixels along one row, from x 10 to x 605.
            mlblName(intI).Location = New Point(10 + (intI - 3) * 85, 52)
        Next
        mlblName(11).Location = New Point(700, 52)
    End Sub

    Public Sub mcntHP_Init()
        ' Clears every text; the next mcntHP_Disp then blanks all labels.
        ReDim mcntHP_NAME(11)
    End Sub

    Public Sub mcntHP_Disp()
        Dim intI As Integer

        For intI = 0 To 11
            ' All twelve labels are rewritten each time, and a Nothing entry shows as empty.
            mlblName(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub

End Class
