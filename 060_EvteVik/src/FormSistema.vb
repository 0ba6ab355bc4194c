' Declares the controls of a Windows Forms window built with the form designer: four tab pages
' named Checkout, Valnevik, Obdalin and Online, many text boxes and caption labels, a terminal
' combo box, and the buttons F9Button and F12Button. Every control field is Friend WithEvents.
' Code in the same assembly can therefore reach each one, and any method of this partial class can
' bind to its events with a Handles clause. Two more fields, a DataRow array and a Boolean, hold
' state for the form's own logic.
Imports Conexao
Imports System.Data.OleDb
Imports Microsoft.ReportingServices
Imports Microsoft.Win32
Imports Auxiliares
Imports System.Data.Common
Imports ClassNota
Imports ClassNota.NtFiscal
Imports Integracao

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field starts as Nothing, so reading a property of one before an instance is
    ''' assigned throws NullReferenceException. Assigning a new instance to a WithEvents field
    ''' detaches the Handles-bound methods from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Renaming this button or any other field here breaks every Handles clause that names it, so
    ''' the event wiring must change together with the field name.
    ''' </summary>
    Friend WithEvents F9Button As System.Windows.Forms.Button
    Friend WithEvents F12Button As System.Windows.Forms.Button
    ''' <summary>
    ''' A TabPage is shown only after it is added to the TabPages collection of a TabControl, and
    ''' controls placed on it are visible only while it is the selected tab.
    ''' </summary>
    Friend WithEvents Checkout As System.Windows.Forms.TabPage
    Friend WithEvents BarraTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExecutaPagamentoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VendaCartaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents QtdeValorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents IdentificacaocpfTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HorarioReducaozTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExecutaNoCheckoutTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label144 As System.Windows.Forms.Label
    Friend WithEvents Label145 As System.Windows.Forms.Label
    Friend WithEvents Label129 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents Label84 As System.Windows.Forms.Label
    ''' <summary>
    ''' SelectedItem is Nothing and SelectedIndex is -1 while no entry is chosen, so code that reads
    ''' the terminal choice must handle that empty case.
    ''' </summary>
    Friend WithEvents TerminalComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Valnevik As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Text on these boxes is always a String, and an empty box yields a zero-length string, so any
    ''' number or setting typed here must be parsed and checked before use.
    ''' </summary>
    Friend WithEvents ValnevikObdalinTextBox As System.Windows.Forms.TextBox
    Friend WithEvents valnevikLogTraceTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValnevikArquivoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label247 As System.Windows.Forms.Label
    Friend WithEvents Label260 As System.Windows.Forms.Label
    Friend WithEvents Label261 As System.Windows.Forms.Label
    Friend WithEvents Label262 As System.Windows.Forms.Label
    Friend WithEvents Label264 As System.Windows.Forms.Label
    Friend WithEvents Label265 As System.Windows.Forms.Label
    Friend WithEvents Label266 As System.Windows.Forms.Label
    Friend WithEvents Label267 As System.Windows.Forms.Label
    Friend WithEvents Label268 As System.Windows.Forms.Label
    Friend WithEvents Label269 As System.Windows.Forms.Label
    Friend WithEvents Obdalin As System.Windows.Forms.TabPage
    Friend WithEvents ObdalinNotificacaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ObdalinTransferenciaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ObdalinDataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ObdalinAlteracaoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label133 As System.Windows.Forms.Label
    Friend WithEvents Label218 As System.Windows.Forms.Label
    Friend WithEvents Label219 As System.Windows.Forms.Label
    Friend WithEvents Label221 As System.Windows.Forms.Label
    Friend WithEvents Label222 As System.Windows.Forms.Label
    Friend WithEvents Label223 As System.Windows.Forms.Label
    Friend WithEvents Label224 As System.Windows.Forms.Label
    Friend WithEvents Label225 As System.Windows.Forms.Label
    Friend WithEvents Label226 As System.Windows.Forms.Label
    Friend WithEvents Label227 As System.Windows.Forms.Label
    Friend WithEvents Label228 As System.Windows.Forms.Label
    Friend WithEvents Online As System.Windows.Forms.TabPage
    Friend WithEvents OnlineDataLocalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OnlineMaqLocalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OnlineDataTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OnlineMaqTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OnlineTimeoutTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OnlineMesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OnlineQtdMesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Label89 As System.Windows.Forms.Label

    'componentes para conexão com o banco sql-server versão Welsarel 3.0
    Dim _drConfig() As DataRow
    ''' <summary>
    ''' A class-level Dim makes bShow Private to FormSistema, and it starts as False. The _drConfig
    ''' array above starts as Nothing with no length, so both fields must be assigned before they
    ''' carry meaning.
    ''' </summary>
    Dim bShow As Boolean

End Class
