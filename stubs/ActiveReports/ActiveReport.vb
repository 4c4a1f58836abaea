' Stand-in for DataDynamics.ActiveReports.ActiveReport (a commercial report engine that no registry
' serves). Only the members the program calls are here.

''' <summary>
''' 帳票の基底。レイアウトを読み、セクションとフィールドを持つ。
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
    Private mcolSections As New List(Of Section)
    Private mcolFields As New FieldCollection
#End Region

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

End Class
