' Stand-in for the Fields collection of DataDynamics.ActiveReports.

''' <summary>
''' 帳票のフィールド(名前と値)。
''' </summary>
Public Class Field
    Public Name As String
    Public Value As Object
End Class

Public Class FieldCollection
    Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Field)

    Public Overloads Sub Add(ByVal strName As String)
        Dim fld As New Field

        fld.Name = strName
        MyBase.Add(fld)
    End Sub

    Protected Overrides Function GetKeyForItem(ByVal item As Field) As String
        Return item.Name
    End Function

End Class
