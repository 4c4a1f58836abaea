''' <summary>
''' 担当者マスタ(範囲画面の担当者変更で確認する)。
''' </summary>
Public Class ClsTanto
    Inherits ClsMaster

#Region "変数定義"
    Public mintKaisya As Integer
    Public mlngCd As Long
    Public mstr担当者_Name As String
#End Region

    ''' <summary>
    ''' mintKaisya・mlngCd の担当者があれば名称を mstr担当者_Name に入れて True。
    ''' </summary>
    Public Function fnc担当者_Check() As Boolean
        Dim row As DataRow = fncRow_get("SELECT name FROM tanto WHERE kaisya = @p0 AND cd = @p1", mintKaisya, mlngCd)

        mstr担当者_Name = ""
        If row Is Nothing Then
            Return False
        End If
        mstr担当者_Name = CStr(row("name"))
        Return True
    End Function

End Class
