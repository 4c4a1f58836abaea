''' <summary>
''' システムマスタ(会社ごとの期首月・締日)。
''' </summary>
Public Class ClsSystm
    Inherits ClsMaster

#Region "変数定義"
    Public Structure udtSYSTM
        Dim mintKAISYA As Integer
        ''' <summary>期首月</summary>
        Dim mintHAJIME As Integer
        ''' <summary>締日(0 は月末)</summary>
        Dim mintSIME As Integer
    End Structure
    ''' <summary>
    ''' Only element 0 is used; the caller puts the company there before fncシステム_get.
    ''' </summary>
    Public mudtSYSTM(0) As udtSYSTM
#End Region

    Public Sub subシステム_Clear_All()
        ' Resets element 0 to zeros, the key included.
        ReDim mudtSYSTM(0)
    End Sub

    ''' <summary>
    ''' mudtSYSTM(0).mintKAISYA の行を読む。無ければ False。
    ''' </summary>
    Public Function fncシステム_get() As Boolean
        Dim row As DataRow = fncRow_get("SELECT hajime, sime FROM systm WHERE kaisya = @p0", mudtSYSTM(0).mintKAISYA)

        ' On a miss the start month and closing day keep their previous values.
        If row Is Nothing Then
            Return False
        End If
        mudtSYSTM(0).mintHAJIME = CInt(row("hajime"))
        ' Both columns must be non-null, since CInt of DBNull throws.
        mudtSYSTM(0).mintSIME = CInt(row("sime"))
        Return True
    End Function

End Class
