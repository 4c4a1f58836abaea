''' <summary>
''' 品番マスタ(ブランド＋品番の名称)。
''' </summary>
Public Class ClsHinban
    Inherits ClsMaster

#Region "変数定義"
    Public mintKAISYA As Integer
    Public mintMAKER As Integer
    Public mstrHINBAN As String
    Public mstrHINBAN_NM As String
#End Region

    ''' <summary>
    ''' 品番があれば名称を mstrHINBAN_NM に入れて True。
    ''' </summary>
    Public Function Fnc品番_Check() As Boolean
        ' Matches company, maker and hinban together; the same hinban under another maker is a
        ' separate row.
        Dim row As DataRow = fncRow_get("SELECT name FROM hinban WHERE kaisya = @p0 AND maker = @p1 AND hinban = @p2", mintKAISYA, mintMAKER, mstrHINBAN)

        ' Cleared before the result is checked, so a failed lookup leaves an empty name rather
        ' than the previous one.
        mstrHINBAN_NM = ""
        If row Is Nothing Then
            Return False
        End If
        mstrHINBAN_NM = CStr(row("name"))
        Return True
    End Function

End Class
