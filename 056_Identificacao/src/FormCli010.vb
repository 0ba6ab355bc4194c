' Declares the designer half of a Windows Forms form: the labels and text boxes it shows, a
' Dispose override that frees the designer's component container, and a few state fields. The
' controls are Friend WithEvents, so other code in the class can attach handlers with Handles
' clauses, and other code in the assembly can reach them. Two fields are Shared, so their values
' are common to every instance of the form rather than kept per window.
Imports Auxiliares
Imports Conexao

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormCli010
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if releasing the components
        ' throws.
        Try
            ' Components are released only on an explicit Dispose (disposing True), and only if
            ' the container exists, since components stays Nothing when no container-owned
            ' component was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one moves its Handles-bound
    ''' handlers to that control.
    ''' </summary>
    Friend WithEvents estadoLabel As Label
    Friend WithEvents ds_municTextBox As TextBox
    Friend WithEvents cidadeLabel As Label
    Friend WithEvents ds_bairTextBox As TextBox
    Friend WithEvents bairroLabel As Label
    Friend WithEvents ds_complTextBox As TextBox
    Friend WithEvents complementoLabel As Label
    Friend WithEvents ds_endTextBox As TextBox
    Friend WithEvents enderecoLabel As Label
    Friend WithEvents nr_foneTextBox As TextBox
    Friend WithEvents telefoneLabel As Label
    Friend WithEvents nr_cfcpfTextBox As TextBox
    Friend WithEvents cpfCnpjLabel As Label
    Friend WithEvents funSldLabel As Label
    Friend WithEvents dpnSldLabel As Label
    Friend WithEvents funDebLabel As Label
    Friend WithEvents dpnDebitoLabel As Label
    Friend WithEvents dependTextBox As TextBox
    Friend WithEvents dispDpnLabel As Label
    Friend WithEvents percent3Label As Label
    Friend WithEvents pc_acrescLabel As Label
    Friend WithEvents jurosdiaLabel As Label
    Friend WithEvents dspDiaLabel As Label
    Friend WithEvents nr_carencLabel As Label
    Friend WithEvents dspcarLabel As Label
    Friend WithEvents dt_vencLabel As Label
    Friend WithEvents dspFecLabel As Label
    Friend WithEvents percent2Label As Label
    Friend WithEvents pc_pgtdpLabel As Label
    Friend WithEvents faturarLabel As Label
    Friend WithEvents empLimLabel As Label
    Friend WithEvents limiteLabel As Label
    Friend WithEvents id_dscLabel As Label
    Friend WithEvents percentLabel As Label
    Friend WithEvents pc_dscLabel As Label
    Friend WithEvents descontoLabel As Label
    Friend WithEvents ds_prmLabel As Label
    Friend WithEvents nr_tabLabel As Label
    Friend WithEvents promocaoLabel As Label
    Friend WithEvents empSldLabel As Label
    Friend WithEvents empDebLabel As Label
    Friend WithEvents saldoLabel As Label
    Friend WithEvents debitoLabel As Label
    Friend WithEvents clienteTextBox As TextBox
    Friend WithEvents clienteLabel As Label
    Friend WithEvents nr_cepTextBox As TextBox
    Friend WithEvents cepLabel As Label
    Friend WithEvents LabelTracoIE As Label

#Region " Fields & variables "

    Private _sTitle As String
    ''' <summary>
    ''' Public, unlike the other instance fields, so code outside the class can set or read it
    ''' directly.
    ''' </summary>
    Public _bNovoCliente As Boolean
    Private _bLimite As Boolean
    Private _bFidelidade As Boolean
    Private _tpConexao As Auxiliar.TipoConexao

    ''' <summary>
    ''' Shared and starting empty, so a value written by one form instance is still seen by the next
    ''' one opened.
    ''' </summary>
    Private Shared codClienteString As String = String.Empty
    Private Shared _sTipo As String = String.Empty

#End Region

End Class
