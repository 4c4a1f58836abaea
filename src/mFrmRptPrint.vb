''' <summary>
''' 帳票出力画面。gintPrintType(1 プレビュー / 2 印刷 / 3 PDF)で RptSK5033_Out を出力する。
''' 出力処理は「帳票」の課題で作る。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

End Class
