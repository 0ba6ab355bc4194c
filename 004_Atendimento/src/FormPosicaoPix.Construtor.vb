Imports System.Data
Imports System.ComponentModel

Imports Conexao.ADOSeven
Imports Conexao
Imports Auxiliares
Imports ImpressoraFiscal.Fiscal

Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Dim _oAdo As New GenericSql
    Dim _oComando As New GenericCommand
    Dim _oData As New Auxiliares.Data
    Dim _oMsg As New FrmShowAlert
        Dim _sStsInicial As New String(String.Empty)
        Public _bCheck As Boolean = False ' indica que existe um cheque a ser validado e descrito
        Public _bManual As Boolean = False ' Indica que esta alterando devido ao controle manual do lancto.
        Public _sCaixa As New String(String.Empty) ' Define o usuario da modificação no ato
        Public _sUsuarioAutoriza As New String(String.Empty)

    ''' <summary>
    ''' Field initializers such as _oAdo and _oMsg have already run here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally lets the base form release its own handle even if disposing the components
        ' throws.
        Try
            ' Components are only released on an explicit Dispose; when called from finalization
            ' they may already be collected, so they are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
