' Declares the fields of a Windows Forms form: its controls, grouped by name prefixes such as Dest
' and Trans across tab pages, plus private DataRow references, Boolean flags and Decimal values
' that hold its working state. Every control is declared WithEvents, so handlers bound with
' Handles clauses follow whatever instance the field holds. None of the fields has an initializer,
' so each starts at its type's default (Nothing for controls and rows, False for Booleans, zero
' for Decimals) and must be assigned before it is read.
Imports Almevik
Imports XmlDown
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports FormPro001

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend access lets any code in the same assembly read or set these controls directly, not
    ''' only the form itself.
    ''' </summary>
    Friend WithEvents CnpjDestTextBox As Windows.Forms.TextBox
    Friend WithEvents NomeDestTextBox As Windows.Forms.TextBox
    Friend WithEvents Label59 As Windows.Forms.Label
    Friend WithEvents Label60 As Windows.Forms.Label
    Friend WithEvents Label61 As Windows.Forms.Label
    Friend WithEvents Label65 As Windows.Forms.Label
    Friend WithEvents Label66 As Windows.Forms.Label
    Friend WithEvents Label67 As Windows.Forms.Label
    Friend WithEvents Label68 As Windows.Forms.Label
    Friend WithEvents Label69 As Windows.Forms.Label
    Friend WithEvents Label70 As Windows.Forms.Label
    Friend WithEvents Label71 As Windows.Forms.Label
    Friend WithEvents Label72 As Windows.Forms.Label
    ''' <summary>
    ''' Because the button field is WithEvents, assigning a different Button to it moves any
    ''' Handles-bound Click handler to the new instance and detaches it from the old one.
    ''' </summary>
    Friend WithEvents F6DestButton As Windows.Forms.Button
    Friend WithEvents Label73 As Windows.Forms.Label
    ''' <summary>
    ''' A TabPage is displayed only inside a TabControl, but the controls on it stay reachable
    ''' through their own fields whether or not the page is selected.
    ''' </summary>
    Friend WithEvents TransTabPage As Windows.Forms.TabPage
    Friend WithEvents Label194 As Windows.Forms.Label
    Friend WithEvents Label193 As Windows.Forms.Label
    Friend WithEvents Label192 As Windows.Forms.Label
    Friend WithEvents Label191 As Windows.Forms.Label
    Friend WithEvents Label190 As Windows.Forms.Label
    Friend WithEvents TabPage1 As Windows.Forms.TabPage
    ''' <summary>
    ''' SelectedIndex is -1 while nothing is chosen, so code that indexes by it must handle that
    ''' case.
    ''' </summary>
    Friend WithEvents ComboBox1 As Windows.Forms.ComboBox
    Friend WithEvents Label74 As Windows.Forms.Label
    Friend WithEvents Label75 As Windows.Forms.Label
    Friend WithEvents Label76 As Windows.Forms.Label
    Friend WithEvents Label77 As Windows.Forms.Label
    Friend WithEvents Label78 As Windows.Forms.Label
    Friend WithEvents Label79 As Windows.Forms.Label
    Friend WithEvents Label80 As Windows.Forms.Label
    Friend WithEvents Label81 As Windows.Forms.Label
    Friend WithEvents Label82 As Windows.Forms.Label
    Friend WithEvents Label83 As Windows.Forms.Label
    Friend WithEvents Label84 As Windows.Forms.Label
    Friend WithEvents Label85 As Windows.Forms.Label
    Friend WithEvents TextBox1 As Windows.Forms.TextBox
    Friend WithEvents Label86 As Windows.Forms.Label
    ''' <summary>
    ''' The Text a MaskedTextBox returns depends on its TextMaskFormat, which decides whether
    ''' literals and prompt characters are included. MaskCompleted reports whether every required
    ''' position is filled.
    ''' </summary>
    Friend WithEvents MaskedTextBox1 As Windows.Forms.MaskedTextBox
    Friend WithEvents Label87 As Windows.Forms.Label
    Friend WithEvents Label88 As Windows.Forms.Label
    Friend WithEvents TextBox2 As Windows.Forms.TextBox
    Friend WithEvents Label89 As Windows.Forms.Label
    Friend WithEvents TextBox3 As Windows.Forms.TextBox
    Friend WithEvents Label90 As Windows.Forms.Label
    Friend WithEvents TextBox4 As Windows.Forms.TextBox
    Friend WithEvents Label91 As Windows.Forms.Label
    Friend WithEvents TextBox5 As Windows.Forms.TextBox
    Friend WithEvents Label92 As Windows.Forms.Label
    Friend WithEvents TextBox6 As Windows.Forms.TextBox
    Friend WithEvents Label93 As Windows.Forms.Label
    Friend WithEvents TextBox7 As Windows.Forms.TextBox
    Friend WithEvents Label94 As Windows.Forms.Label
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents Button3 As Windows.Forms.Button
    Friend WithEvents Button4 As Windows.Forms.Button
    Friend WithEvents Button5 As Windows.Forms.Button
    Friend WithEvents Label95 As Windows.Forms.Label
    Friend WithEvents Label96 As Windows.Forms.Label
    Friend WithEvents Label97 As Windows.Forms.Label
    Friend WithEvents Label98 As Windows.Forms.Label
    Friend WithEvents TextBox8 As Windows.Forms.TextBox
    Friend WithEvents Label99 As Windows.Forms.Label
    Friend WithEvents TextBox9 As Windows.Forms.TextBox
    Friend WithEvents Label100 As Windows.Forms.Label
    Friend WithEvents Label101 As Windows.Forms.Label
    Friend WithEvents Label102 As Windows.Forms.Label
    Friend WithEvents TextBox10 As Windows.Forms.TextBox
    Friend WithEvents Label103 As Windows.Forms.Label
    Friend WithEvents TextBox11 As Windows.Forms.TextBox
    Friend WithEvents Label104 As Windows.Forms.Label
    Friend WithEvents TextBox12 As Windows.Forms.TextBox
    Friend WithEvents Label105 As Windows.Forms.Label
    Friend WithEvents TextBox13 As Windows.Forms.TextBox
    Friend WithEvents Label106 As Windows.Forms.Label
    Friend WithEvents Label107 As Windows.Forms.Label
    Friend WithEvents Label108 As Windows.Forms.Label
    Friend WithEvents Label109 As Windows.Forms.Label
    Friend WithEvents Label110 As Windows.Forms.Label
    Friend WithEvents TextBox42 As Windows.Forms.TextBox
    Friend WithEvents TextBox43 As Windows.Forms.TextBox
    Friend WithEvents TextBox44 As Windows.Forms.TextBox
    Friend WithEvents TextBox45 As Windows.Forms.TextBox
    Friend WithEvents Label161 As Windows.Forms.Label
    Friend WithEvents Label162 As Windows.Forms.Label
    Friend WithEvents Label163 As Windows.Forms.Label
    Friend WithEvents Label164 As Windows.Forms.Label
    Friend WithEvents Label165 As Windows.Forms.Label
    Friend WithEvents Label166 As Windows.Forms.Label
    Friend WithEvents Label167 As Windows.Forms.Label
    Friend WithEvents Label168 As Windows.Forms.Label
    Friend WithEvents Label169 As Windows.Forms.Label
    Friend WithEvents Label170 As Windows.Forms.Label
    Friend WithEvents Label171 As Windows.Forms.Label
    Friend WithEvents TextBox46 As Windows.Forms.TextBox
    Friend WithEvents TextBox47 As Windows.Forms.TextBox
    Friend WithEvents TextBox48 As Windows.Forms.TextBox
    Friend WithEvents TextBox49 As Windows.Forms.TextBox
    Friend WithEvents TextBox50 As Windows.Forms.TextBox
    Friend WithEvents TextBox51 As Windows.Forms.TextBox
    Friend WithEvents TextBox52 As Windows.Forms.TextBox
    Friend WithEvents TextBox53 As Windows.Forms.TextBox
    Friend WithEvents TextBox54 As Windows.Forms.TextBox
    Friend WithEvents TextBox55 As Windows.Forms.TextBox
    Friend WithEvents TextBox56 As Windows.Forms.TextBox
    Friend WithEvents Label172 As Windows.Forms.Label
    Friend WithEvents Label173 As Windows.Forms.Label
    Friend WithEvents Label174 As Windows.Forms.Label
    Friend WithEvents Label175 As Windows.Forms.Label
    Friend WithEvents Label176 As Windows.Forms.Label
    Friend WithEvents Label177 As Windows.Forms.Label
    Friend WithEvents Label178 As Windows.Forms.Label
    Friend WithEvents Label179 As Windows.Forms.Label
    Friend WithEvents Label180 As Windows.Forms.Label
    Friend WithEvents Label181 As Windows.Forms.Label
    Friend WithEvents Label182 As Windows.Forms.Label
    Friend WithEvents Label183 As Windows.Forms.Label
    Friend WithEvents Label184 As Windows.Forms.Label
    Friend WithEvents Label185 As Windows.Forms.Label
    Friend WithEvents Label186 As Windows.Forms.Label
    Friend WithEvents Label187 As Windows.Forms.Label
    Friend WithEvents Label188 As Windows.Forms.Label
    Friend WithEvents Label189 As Windows.Forms.Label
    Friend WithEvents F6TransButton As Windows.Forms.Button
    Friend WithEvents Label195 As Windows.Forms.Label
    Friend WithEvents InscricaoTransTextBox As Windows.Forms.TextBox
    Friend WithEvents MunTransTextBox As Windows.Forms.TextBox
    Friend WithEvents UfEndComboBox As Windows.Forms.ComboBox
    Friend WithEvents Label199 As Windows.Forms.Label
    Friend WithEvents Label200 As Windows.Forms.Label
    Friend WithEvents Label201 As Windows.Forms.Label
    Friend WithEvents CnpjCpfTransTextBox As Windows.Forms.TextBox
    Friend WithEvents PlacaTextBox As Windows.Forms.TextBox
    Friend WithEvents RazaoTransTextBox As Windows.Forms.TextBox
    Friend WithEvents UfVeiculoComboBox As Windows.Forms.ComboBox
    Friend WithEvents Label198 As Windows.Forms.Label
    Friend WithEvents Label197 As Windows.Forms.Label
    Friend WithEvents Label196 As Windows.Forms.Label
    Friend WithEvents Label203 As Windows.Forms.Label
    Friend WithEvents DadosTextBox As Windows.Forms.TextBox
    Friend WithEvents Label204 As Windows.Forms.Label
    Friend WithEvents EndTransTextBox As Windows.Forms.TextBox
    Friend WithEvents Label202 As Windows.Forms.Label
    ''' <summary>
    ''' These text boxes hold strings, so any conversion to Decimal follows the current culture:
    ''' "1,5" reads as 1.5 under a comma-decimal culture but as 15 under en-US, where the comma is a
    ''' group separator.
    ''' </summary>
    Friend WithEvents PesoBrutoTextBox As Windows.Forms.TextBox
    Friend WithEvents Label210 As Windows.Forms.Label
    Friend WithEvents PesoLiquidoTextBox As Windows.Forms.TextBox
    Friend WithEvents Label209 As Windows.Forms.Label
    Friend WithEvents NumeroTextBox As Windows.Forms.TextBox
    Friend WithEvents Label208 As Windows.Forms.Label
    Friend WithEvents MarcaTextBox As Windows.Forms.TextBox
    Friend WithEvents EspecieTextBox As Windows.Forms.TextBox
    Friend WithEvents QtdeTextBox As Windows.Forms.TextBox
    Friend WithEvents Label207 As Windows.Forms.Label
    Friend WithEvents Label206 As Windows.Forms.Label
    Friend WithEvents Label205 As Windows.Forms.Label
    Friend WithEvents Label211 As Windows.Forms.Label
    Friend WithEvents Label212 As Windows.Forms.Label
    Friend WithEvents Label213 As Windows.Forms.Label
    Friend WithEvents Label214 As Windows.Forms.Label
    Friend WithEvents Label215 As Windows.Forms.Label
    ''' <summary>
    ''' A Windows.Forms.Timer raises Tick on the UI thread, so its handler can touch these controls
    ''' without Invoke. It stays idle until Enabled is set to True or Start is called.
    ''' </summary>
    Friend WithEvents DadosTimer As Windows.Forms.Timer
    ''' <summary>
    ''' The same TextMaskFormat rules apply here. A partly typed value leaves MaskCompleted False.
    ''' </summary>
    Friend WithEvents EmissaoMaskedTextBox As Windows.Forms.MaskedTextBox
    Friend WithEvents Label216 As Windows.Forms.Label
    Friend WithEvents F3Button As Windows.Forms.Button
    Friend WithEvents Label218 As Windows.Forms.Label
    Friend WithEvents Label217 As Windows.Forms.Label
    Friend WithEvents EmissaoTLabel As Windows.Forms.Label
    Friend WithEvents BancarioTextBox As Windows.Forms.TextBox
    Friend WithEvents ChaveTextBox As Windows.Forms.TextBox
    Friend WithEvents Label219 As Windows.Forms.Label
    Friend WithEvents Label221 As Windows.Forms.Label
    Friend WithEvents F9FinButton As Windows.Forms.Button

    ''' <summary>
    ''' These fields hold row references, not copies. Edits made later to the same DataRow show up
    ''' through them, and reading a column while a field is still Nothing throws
    ''' NullReferenceException.
    ''' </summary>
    Private _drFabricante As DataRow
    Private _drProduto As DataRow
    Private _drOperacao As DataRow
    Private _drIcmsEnt As DataRow

    ''' <summary>
    ''' These flags live for as long as the form instance does. A value set in one event handler is
    ''' still in place when the next handler runs, until something resets it.
    ''' </summary>
    Private _bF9 As Boolean
    Private _bF8 As Boolean
    Private _bSel As Boolean
    Private _bXml As Boolean
    Private _bAlter As Boolean
    Private _bLiq As Boolean
    Private _bMudou As Boolean
    Private _bDuplicado As Boolean
    Private _bSubs As Boolean
    Private _bProd As Boolean
    Private _bEmbalagem As Boolean
    Private _bRec As Boolean
    Private _bCfop As Boolean
    Private _bGridCfop As Boolean
    Private _bAdicPed As Boolean
    Private _bCalc As Boolean
    Private _bVal As Boolean
    Private _bLojas As Boolean
    Private _bAutoriza As Boolean
    Private _bValores As Boolean
    Private _bTecnica As Boolean
    ''' <summary>
    ''' It starts False like the other flags, even though it lacks the underscore prefix.
    ''' </summary>
    Private bShow As Boolean

    ''' <summary>
    ''' Decimal arithmetic is base 10, so 0.1D + 0.2D is exactly 0.3D, where Double would give
    ''' 0.30000000000000004. Results beyond about 7.9E28 throw OverflowException instead of
    ''' wrapping.
    ''' </summary>
    Private _dAuxLiq As Decimal
    Private _dQtde As Decimal
    Private _dItens As Decimal
    Private _dDif As Decimal
    Private _dDigitado As Decimal

    ''' <summary>
    ''' Being Public, this row can be set by any code holding a reference to the form, for example
    ''' before the form is shown. Otherwise it stays Nothing.
    ''' </summary>
    Public _drPedido As DataRow
    ''' <summary>
    ''' An unassigned array is Nothing, which is not the same as an empty one: reading Length on
    ''' Nothing throws, so test for Nothing before looping.
    ''' </summary>
    Public _drTrib() As DataRow

    ''' <summary>
    ''' Declaring these after the public fields changes nothing about their order of setup, since no
    ''' field has an initializer and both start False.
    ''' </summary>
    Private _bFinan As Boolean
    Private _bPedido As Boolean

End Class
