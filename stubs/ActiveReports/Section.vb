' Stand-in for the section classes of DataDynamics.ActiveReports (GroupHeader, GroupFooter, Detail).

''' <summary>
''' 帳票のセクション。コントロールをレイアウト順に持ち、配置の前に Format を上げる。
''' </summary>
Public Class Section

    Public Event Format As EventHandler

    Public Name As String
    ''' <summary>グループヘッダーで改グループを決めるフィールド</summary>
    Public DataField As String
    Public Height As Single
    ''' <summary>ページごとに先頭へ並べるヘッダー</summary>
    Public RepeatOnPage As Boolean
    Public BackColor As Color
    Public ReadOnly Controls As New List(Of ARControl)
    Public ReadOnly Bookmarks As New List(Of String)

    Public Sub AddBookmark(ByVal strLabel As String)
        Bookmarks.Add(strLabel)
    End Sub

    Friend Sub OnFormat()
        RaiseEvent Format(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' レイアウトの Section 要素から型に合ったセクションを作る。
    ''' </summary>
    Friend Shared Function FromXml(ByVal xsec As XElement) As Section
        Dim sec As Section

        Select Case CStr(xsec.Attribute("Type"))
            Case "GroupHeader"
                sec = New GroupHeader
            Case "GroupFooter"
                sec = New GroupFooter
            ' Any other Type becomes a Detail here, while ActiveReports has separate page and
            ' report header and footer sections.
            Case Else
                sec = New Detail
        End Select
        sec.Name = CStr(xsec.Attribute("Name"))
        sec.DataField = CStr(xsec.Attribute("DataField"))
        sec.Height = CSng(If(CStr(xsec.Attribute("Height")), "0"))
        sec.RepeatOnPage = CStr(xsec.Attribute("Repeat")) = "OnPage"
        For Each xctl As XElement In xsec.Elements("Control")
            sec.Controls.Add(ARControl.FromXml(xctl))
        Next
        Return sec
    End Function

End Class

Public Class GroupHeader
    Inherits Section
End Class

Public Class GroupFooter
    Inherits Section
End Class

Public Class Detail
    Inherits Section
End Class
