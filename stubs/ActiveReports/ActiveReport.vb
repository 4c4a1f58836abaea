' Stand-in for DataDynamics.ActiveReports.ActiveReport (a commercial report engine that no registry
' serves). Only the members the program calls are here, plus Run and Document for the print form.

''' <summary>
''' 帳票の基底。レイアウトを読み、セクションとフィールドを持ち、Run でデータを読みながら
''' セクションをページに並べる。
''' </summary>
Public Class ActiveReport

#Region "イベント"
    Public Event DataInitialize As EventHandler
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public Class FetchEventArgs
        Inherits EventArgs
        ''' <summary>True でデータ終わり</summary>
        Public EOF As Boolean
    End Class
#End Region

#Region "変数定義"
    ''' <summary>用紙(A4 横)と余白、インチ</summary>
    Private Const PAGE_WIDTH As Single = 11.69F
    ''' <summary>
    ''' Paper and margins are fixed here at A4 landscape with 0.3 inch margins, where ActiveReports
    ''' takes size, orientation and margins from the report's PageSettings.
    ''' </summary>
    Private Const PAGE_HEIGHT As Single = 8.27F
    Private Const MARGIN As Single = 0.3F

    Private mcolSections As New List(Of Section)
    Private mcolFields As New FieldCollection
    Private mdoc As Document
    Private msngY As Single
    ''' <summary>ページ数が決まってから埋める PageCount の項目</summary>
    Private mcolPageCount As New List(Of PageItem)
    ''' <summary>グループフッターの合計(フッター→コントロール→合計)</summary>
    Private mdicSum As New Dictionary(Of ARControl, Decimal)
    ''' <summary>直前の明細のフィールド値(フッターに出す)</summary>
    Private mdicLast As New Dictionary(Of String, Object)
#End Region

#Region "プロパティ"
    Public ReadOnly Property Sections(ByVal strName As String) As Section
        Get
            Return mcolSections.Find(Function(sec) sec.Name = strName)
        End Get
    End Property

    Public ReadOnly Property Fields As FieldCollection
        Get
            Return mcolFields
        End Get
    End Property

    ''' <summary>Run で作ったページ</summary>
    Public ReadOnly Property Document As Document
        Get
            Return mdoc
        End Get
    End Property
#End Region

    ''' <summary>
    ''' typ のアセンブリに埋め込まれたレイアウト(strResource)からセクションとコントロールを作る。
    ''' </summary>
    Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
        Dim xdoc As XDocument

        Using stm As IO.Stream = typ.Assembly.GetManifestResourceStream(strResource)
            xdoc = XDocument.Load(stm)
        End Using
        mcolSections.Clear()
        For Each xsec As XElement In xdoc.Root.Elements("Section")
            mcolSections.Add(Section.FromXml(xsec))
        Next
    End Sub

#Region "実行"
    ''' <summary>
    ''' DataInitialize のあと EOF まで FetchData を呼び、グループヘッダーの DataField が変わるたびに
    ''' 内側のグループを閉じて(フッター)開き直し(ヘッダー)、明細を並べる。
    ''' ヘッダーとフッターはレイアウト順に外側から・内側から組になる。
    ''' </summary>
    Public Sub Run()
        Dim colHeader As List(Of Section) = mcolSections.FindAll(Function(sec) TypeOf sec Is GroupHeader)
        Dim colFooter As List(Of Section) = mcolSections.FindAll(Function(sec) TypeOf sec Is GroupFooter)
        Dim secDetail As Section = mcolSections.Find(Function(sec) TypeOf sec Is Detail)
        Dim objKey(colHeader.Count - 1) As Object
        Dim blnFirst As Boolean = True
        Dim eArgs As FetchEventArgs
        Dim intBreak As Integer
        Dim intI As Integer

        mdoc = New Document
        mcolPageCount.Clear()
        ' Only DataInitialize and FetchData are raised in this stub; ActiveReports also raises
        ' report and page events such as ReportStart, ReportEnd, PageStart and PageEnd.
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        Call subPage_New()
        Do
            eArgs = New FetchEventArgs
            RaiseEvent FetchData(Me, eArgs)
            If eArgs.EOF Then
                Exit Do
            End If

            intBreak = If(blnFirst, 0, colHeader.Count)
            For intI = colHeader.Count - 1 To 0 Step -1
                If Not String.IsNullOrEmpty(colHeader(intI).DataField) AndAlso Not Equals(objKey(intI), mcolFields(colHeader(intI).DataField).Value) Then
                    intBreak = Math.Min(intBreak, intI)
                End If
            Next
            If Not blnFirst Then
                Call subFooter_Print(colFooter, colHeader.Count - 1, intBreak)
            End If
            For intI = intBreak To colHeader.Count - 1
                If fncFooter(colFooter, colHeader.Count, intI) IsNot Nothing Then
                    For Each ctl As ARControl In fncFooter(colFooter, colHeader.Count, intI).Controls
                        If TypeOf ctl Is TextBox AndAlso CType(ctl, TextBox).SummaryRunning = "Group" Then
                            mdicSum(ctl) = 0
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(colHeader(intI).DataField) Then
                    objKey(intI) = mcolFields(colHeader(intI).DataField).Value
                End If
                If Not colHeader(intI).RepeatOnPage Then
                    Call subSection_Print(colHeader(intI), Nothing)
                End If
            Next

            Call subSection_Print(secDetail, Nothing)
            mdicLast.Clear()
            For Each fld As Field In mcolFields
                mdicLast(fld.Name) = fld.Value
            Next
            For Each ctl As ARControl In mdicSum.Keys.ToList()
                mdicSum(ctl) = mdicSum(ctl) + fncDecimal(mcolFields(ctl.DataField).Value)
            Next
            blnFirst = False
        Loop
        If Not blnFirst Then
            Call subFooter_Print(colFooter, colHeader.Count - 1, 0)
        End If
        mcolPageCount.ForEach(Sub(itm) itm.Text = CStr(mdoc.Pages.Count))
    End Sub

    ''' <summary>
    ''' グループ intFrom から intTo まで(内側から)閉じてフッターを並べる。
    ''' </summary>
    Private Sub subFooter_Print(ByVal colFooter As List(Of Section), ByVal intFrom As Integer, ByVal intTo As Integer)
        Dim intI As Integer

        For intI = intFrom To intTo Step -1
            If fncFooter(colFooter, intFrom + 1, intI) IsNot Nothing Then
                Call subSection_Print(fncFooter(colFooter, intFrom + 1, intI), mdicLast)
            End If
        Next
    End Sub

    ''' <summary>
    ''' intCount 個のヘッダーの intI 番目と組になるフッター(ヘッダーは外側から、フッターは内側から並ぶ)。
    ''' </summary>
    Private Function fncFooter(ByVal colFooter As List(Of Section), ByVal intCount As Integer, ByVal intI As Integer) As Section
        If intCount - 1 - intI < colFooter.Count Then
            Return colFooter(intCount - 1 - intI)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' コントロールにフィールド(フッターは直前の明細の値と合計)を入れ、Format を上げてから、
    ''' 入りきらなければ改ページして、表示するコントロールを並べる。
    ''' </summary>
    Private Sub subSection_Print(ByVal sec As Section, ByVal dicValues As Dictionary(Of String, Object))
        Call subBind(sec, dicValues)
        sec.OnFormat()
        If msngY + sec.Height > PAGE_HEIGHT - MARGIN * 2 Then
            Call subPage_New()
        End If
        Call subSection_Layout(sec)
    End Sub

    ''' <summary>
    ''' 新しいページ。RepeatOnPage のヘッダーを先頭に並べる。
    ''' </summary>
    Private Sub subPage_New()
        mdoc.Pages.Add(New List(Of PageItem))
        msngY = 0
        For Each sec As Section In mcolSections.FindAll(Function(s) s.RepeatOnPage)
            Call subBind(sec, Nothing)
            sec.OnFormat()
            Call subSection_Layout(sec)
        Next
    End Sub

    Private Sub subBind(ByVal sec As Section, ByVal dicValues As Dictionary(Of String, Object))
        Dim objValue As Object

        For Each ctl As ARControl In sec.Controls
            If String.IsNullOrEmpty(ctl.DataField) Then
                Continue For
            End If
            Select Case ctl.DataField
                Case "PageNumber"
                    objValue = mdoc.Pages.Count
                Case "PageCount"
                    objValue = ""
                Case Else
                    If mdicSum.ContainsKey(ctl) Then
                        objValue = mdicSum(ctl)
                    ElseIf dicValues IsNot Nothing Then
                        objValue = dicValues(ctl.DataField)
                    Else
                        objValue = mcolFields(ctl.DataField).Value
                    End If
            End Select
            If TypeOf ctl Is TextBox Then
                CType(ctl, TextBox).Value = objValue
            Else
                ctl.Text = Convert.ToString(objValue)
            End If
        Next
    End Sub

    Private Sub subSection_Layout(ByVal sec As Section)
        Dim pg As List(Of PageItem) = mdoc.Pages(mdoc.Pages.Count - 1)
        Dim itm As PageItem

        If Not sec.BackColor.IsEmpty Then
            pg.Add(New PageItem With {.Kind = PageItem.ItemKind.Fill, .Left = MARGIN, .Top = MARGIN + msngY,
                                      .Width = PAGE_WIDTH - MARGIN * 2, .Height = sec.Height, .Color = sec.BackColor})
        End If
        For Each ctl As ARControl In sec.Controls
            If ctl.Visible Then
                itm = New PageItem With {.Kind = If(TypeOf ctl Is Line, PageItem.ItemKind.Line, PageItem.ItemKind.Text),
                    .Left = MARGIN + ctl.Left, .Top = MARGIN + msngY + ctl.Top, .Width = ctl.Width, .Height = ctl.Height,
                    .Text = ctl.Text, .Alignment = ctl.Alignment, .FontSize = ctl.FontSize, .Bold = ctl.Bold}
                pg.Add(itm)
                If ctl.DataField = "PageCount" Then
                    mcolPageCount.Add(itm)
                End If
            End If
        Next
        For Each strBookmark As String In sec.Bookmarks
            mdoc.Bookmarks.Add(New KeyValuePair(Of String, Integer)(strBookmark, mdoc.Pages.Count))
        Next
        sec.Bookmarks.Clear()
        msngY += sec.Height
    End Sub

    ''' <summary>
    ''' 書式付きの数(1,234)も数にする。数でなければ 0。
    ''' </summary>
    Private Function fncDecimal(ByVal objValue As Object) As Decimal
        Dim decValue As Decimal

        Decimal.TryParse(Convert.ToString(objValue), Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, decValue)
        Return decValue
    End Function
#End Region

End Class
