' Stand-in for the report controls of DataDynamics.ActiveReports (Label, TextBox, Line).

''' <summary>
''' 帳票コントロール。位置・大きさ・表示とフィールドの結び付けを持つ。
''' </summary>
Public Class ARControl

    Public Name As String
    Public Left As Single
    Public Top As Single
    Public Width As Single
    Public Height As Single
    Public Visible As Boolean = True
    ''' <summary>結び付けるフィールド名</summary>
    Public DataField As String
    Public Text As String = ""
    Public Alignment As StringAlignment = StringAlignment.Near
    Public FontSize As Single = 8
    Public Bold As Boolean

    Friend Shared Function FromXml(ByVal xctl As XElement) As ARControl
        Dim ctl As ARControl

        Select Case CStr(xctl.Attribute("Type"))
            Case "TextBox"
                ctl = New TextBox
                CType(ctl, TextBox).OutputFormat = CStr(xctl.Attribute("OutputFormat"))
                CType(ctl, TextBox).SummaryRunning = CStr(xctl.Attribute("SummaryRunning"))
            Case "Line"
                ctl = New Line
            Case Else
                ctl = New Label
        End Select
        ctl.Name = CStr(xctl.Attribute("Name"))
        ctl.DataField = CStr(xctl.Attribute("DataField"))
        ctl.Text = If(CStr(xctl.Attribute("Text")), "")
        ctl.Left = CSng(If(CStr(xctl.Attribute("Left")), "0"))
        ctl.Top = CSng(If(CStr(xctl.Attribute("Top")), "0"))
        ctl.Width = CSng(If(CStr(xctl.Attribute("Width")), "0"))
        ctl.Height = CSng(If(CStr(xctl.Attribute("Height")), "0"))
        ctl.Visible = CStr(xctl.Attribute("Visible")) <> "False"
        ctl.Alignment = CType([Enum].Parse(GetType(StringAlignment), If(CStr(xctl.Attribute("Alignment")), "Near")), StringAlignment)
        ctl.FontSize = CSng(If(CStr(xctl.Attribute("FontSize")), "8"))
        ctl.Bold = CStr(xctl.Attribute("Bold")) = "True"
        Return ctl
    End Function

End Class

Public Class Label
    Inherits ARControl
End Class

''' <summary>
''' テキストボックス。Value は OutputFormat で Text にする。SummaryRunning="Group" はグループの合計。
''' </summary>
Public Class TextBox
    Inherits ARControl

    Public OutputFormat As String
    Public SummaryRunning As String
    Private mobjValue As Object

    Public Property Value As Object
        Get
            Return mobjValue
        End Get
        Set(ByVal value As Object)
            mobjValue = value
            If TypeOf value Is IFormattable AndAlso Not String.IsNullOrEmpty(OutputFormat) Then
                Text = CType(value, IFormattable).ToString(OutputFormat, Nothing)
            Else
                Text = Convert.ToString(value)
            End If
        End Set
    End Property

End Class

''' <summary>
''' A Line here keeps only Left, Top, Width and Height and is drawn from corner to corner of that
''' box, whereas the ActiveReports Line is placed by its X1, Y1, X2 and Y2 end points.
''' </summary>
Public Class Line
    Inherits ARControl
End Class
