Imports Auxiliares
Imports Conexao

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormEvteVik
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only on an explicit Dispose; from a finalizer the listed components may already be
            ' finalized. The Nothing check covers a form that never created its container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In the Finally block, so the base form still releases its window handle even if
            ' disposing the component list throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    Private _oLogin As Conexao.FormLogSql
    Private oInitialObject As Control
    Private _oControlUltimoPrior As Control
    Private _oControlUltimoNext As Control
    Private _oControlUltimoDireita As Control
End Class
