''' <summary>
''' ブランド(メーカー)マスタ。
''' </summary>
Public Class ClsMaker
    Inherits ClsMaster

#Region "変数定義"
    Public mintKaisya As Integer
    Public mintCd As Integer
    Public mstrMaker_Name As String
#End Region

    ''' <summary>
    ''' mintKaisya・mintCd のブランドがあれば名称を mstrMaker_Name に入れて True。
    ''' </summary>
    Public Function fncMaker_Check() As Boolean
        ' Keyed on company and code; only the first matching row's name is used.
        Dim row As DataRow = fncRow_get("SELECT name FROM maker WHERE kaisya = @p0 AND cd = @p1", mintKaisya, mintCd)

        ' Cleared first so a missing brand leaves an empty name, not the last one found.
        mstrMaker_Name = ""
        If row Is Nothing Then
            Return False
        End If
        mstrMaker_Name = CStr(row("name"))
        Return True
    End Function

    ''' <summary>
    ''' 会社のブランド一覧(cd, name)をコード順に返す。
    ''' </summary>
    Public Function fncメーカー_一覧(ByVal intKaisya As Integer) As DataTable
        ' The cd and name columns are exactly what Cnt自由選択.subList_Set reads to build its check
        ' list.
        Return fncTable_get("SELECT cd, name FROM maker WHERE kaisya = @p0 ORDER BY cd", intKaisya)
    End Function

End Class
