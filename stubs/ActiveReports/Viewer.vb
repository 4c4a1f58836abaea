' Stand-in for the preview viewer control of DataDynamics.ActiveReports.

''' <summary>
''' プレビュー。前・次のボタンでページを送り、しおりを選ぶとそのページを出す。
''' </summary>
Public Class Viewer
    Inherits System.Windows.Forms.UserControl

#Region "変数定義"
    ''' <summary>
    ''' Pages are always drawn at this fixed 96 pixels per inch with no zoom, unlike the
    ''' ActiveReports viewer, which can zoom the page.
    ''' </summary>
    Private Const DPI As Single = 96

    Private mdoc As Document
    Private mintPage As Integer
    Private WithEvents mbtnPrev As New System.Windows.Forms.Button
    Private WithEvents mbtnNext As New System.Windows.Forms.Button
    Private mlblPage As New System.Windows.Forms.Label
    Private WithEvents mlstBookmark As New System.Windows.Forms.ListBox
    Private WithEvents mpnlPage As New System.Windows.Forms.Panel
#End Region

    Public Sub New()
        Dim pnlTool As New System.Windows.Forms.Panel

        pnlTool.Dock = System.Windows.Forms.DockStyle.Top
        pnlTool.Height = 32
        mbtnPrev.Text = "◀"
        mbtnPrev.SetBounds(4, 4, 40, 24)
        mbtnNext.Text = "▶"
        mbtnNext.SetBounds(48, 4, 40, 24)
        mlblPage.SetBounds(96, 8, 120, 20)
        pnlTool.Controls.AddRange({mbtnPrev, mbtnNext, mlblPage})
        mlstBookmark.Dock = System.Windows.Forms.DockStyle.Left
        mlstBookmark.Width = 260
        mpnlPage.Dock = System.Windows.Forms.DockStyle.Fill
        mpnlPage.AutoScroll = True
        mpnlPage.AutoScrollMinSize = New Size(CInt(Document.PAGE_WIDTH * DPI), CInt(Document.PAGE_HEIGHT * DPI))
        mpnlPage.BackColor = Color.Gray
        Controls.AddRange({mpnlPage, mlstBookmark, pnlTool})
    End Sub

    ''' <summary>表示する帳票のページ</summary>
    Public Property Document As Document
        Get
            Return mdoc
        End Get
        Set(ByVal value As Document)
            mdoc = value
            mlstBookmark.Items.Clear()
            For Each bkm As KeyValuePair(Of String, Integer) In mdoc.Bookmarks
                mlstBookmark.Items.Add(bkm.Key)
            Next
            CurrentPage = 0
        End Set
    End Property

    ''' <summary>表示中のページ(0 から)</summary>
    Private Property CurrentPage As Integer
        Get
            Return mintPage
        End Get
        Set(ByVal value As Integer)
            mintPage = Math.Max(0, Math.Min(value, mdoc.Pages.Count - 1))
            mlblPage.Text = (mintPage + 1) & " / " & mdoc.Pages.Count
            mpnlPage.Invalidate()
        End Set
    End Property

    Private Sub mbtnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnPrev.Click
        CurrentPage -= 1
    End Sub

    Private Sub mbtnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mbtnNext.Click
        CurrentPage += 1
    End Sub

    Private Sub mlstBookmark_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mlstBookmark.SelectedIndexChanged
        If mlstBookmark.SelectedIndex >= 0 Then
            CurrentPage = mdoc.Bookmarks(mlstBookmark.SelectedIndex).Value - 1
        End If
    End Sub

    Private Sub mpnlPage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mpnlPage.Paint
        If mdoc IsNot Nothing AndAlso mdoc.Pages.Count > 0 Then
            e.Graphics.TranslateTransform(mpnlPage.AutoScrollPosition.X, mpnlPage.AutoScrollPosition.Y)
            mdoc.DrawPage(mintPage, e.Graphics, DPI)
        End If
    End Sub

End Class
