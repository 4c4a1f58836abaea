''' <summary>
''' 帳票出力画面。開いたときに RptSK5033_Out を作って流し(帳票は作るときに行数を読むので、
''' 取得のあとのここで作る)、gintPrintType で 1 プレビュー(閉じると範囲画面に戻る)、
''' 2 印刷(gstrPrinterNm、無ければ gstrIniプリンター)、3 PDF(subPDFFile_Out で選んだファイル)にする。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

#Region "変数定義"
    Public rptOut As RptSK5033_Out
    Public Viewer As New DataDynamics.ActiveReports.Viewer
#End Region

    Public Sub New()
        Me.Text = gHeaderTitle
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(1180, 860)
        Viewer.Dock = DockStyle.Fill
        Me.Controls.Add(Viewer)
    End Sub

    ''' <summary>
    ''' Any gintPrintType other than 1 to 3 leaves the form open with an empty viewer.
    ''' </summary>
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        rptOut = New RptSK5033_Out
        rptOut.Run()
        Select Case gintPrintType
            Case 1
                Viewer.Document = rptOut.Document
            Case 2
                ' Len returns 0 for Nothing as well as for an empty string, so either one falls
                ' back to gstrIniプリンター.
                rptOut.Document.Print(If(Len(gstrPrinterNm) > 0, gstrPrinterNm, gstrIniプリンター))
                Me.Close()
            Case 3
                ' Printing and PDF close the form at once; only the preview stays open.
                rptOut.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select
    End Sub

End Class
