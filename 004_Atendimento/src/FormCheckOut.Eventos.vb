' Handles the checkout form's keyboard and validation events. A form-level KeyDown dispatcher
' turns function keys and Alt combinations into calls to the matching button handlers or dialogs,
' and per-textbox KeyPress handlers filter or format characters as they are typed. _bPopKeyAll is
' a re-entrancy guard for the dispatcher, and _bGaveta stops a second drawer opening within one
' key event; the Finally block clears both. The grid's row events swap the empty-grid background
' image and the LogoPictureBox image, and Validated handlers normalise quantity, discount and
' seller input. The file also declares payment-type enums, a control/Boolean pair class and a
' binary-serialization clone helper.
Imports System.Data.SqlClient
Imports System.IO
Imports Conexao.Permissao
Imports Conexao.GenericCommand
Imports Auxiliares
Imports Almevik.ProPublicas
Imports TorneRia.publica
Imports Almevik.Identificacao_do_PBM
Imports Almevik.PaaF

Imports ImpressoraFiscal

Imports System.Threading.Thread

Imports clsBarrasQrCode
Imports AlmeVik.PBM
Imports Entregas.Entregas

Imports ImpressoraFiscal.Fiscal


Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    'Variaveis Publicas



    Public Structure DadosBoleto
        ''' <summary>
        ''' Dim inside a Structure declares public fields, so all seven strings can be read and
        ''' written by callers, and each starts as Nothing until assigned.
        ''' </summary>
        Dim sBanco As String
        Dim sAgencia As String
        Dim sConta As String
        Dim sCarteira As String
        Dim sEndereco As String
        Dim sToken As String
        Dim sSeqFis As String
    End Structure

#Region "Tabela de Meios de Pagamento SEVEN"
    ''' <summary>
    ''' Values run contiguously from 1 to 12, one per member, so any integer in that range casts to
    ''' a named member.
    ''' </summary>
    Public Enum MeioPagamentoSeven
        Dinheiro = 1
        Cheque = 2
        Cartao = 3
        Prazo = 4
        Outros = 5
        TEF = 6
        ChequeConsulta = 7
        Normal = 8
        ContaCorrente = 9
        Convenio = 10
        Crediario = 11
        Pix = 12
    End Enum
#End Region

#Region "Tabela de Meios de Pagamento CFE"
    ''' <summary>
    ''' Values have gaps (6 to 9, 14 to 16 and 18 to 98 are unused), so casting an arbitrary integer
    ''' can yield an unnamed value; Enum.IsDefined is the way to check one before use.
    ''' </summary>
    Public Enum MeioPagamentoCfe

        ''' <summary>
        ''' Dinheiro
        ''' </summary>
        Dinheiro = 1
        ''' <summary>
        ''' Cheque
        ''' </summary>
        Cheque = 2
        ''' <summary>
        ''' Cartão de Crédito
        ''' </summary>
        CartaoCredito = 3
        ''' <summary>
        ''' Cartão de Débito
        ''' </summary>
        CartaoDebito = 4
        ''' <summary>
        ''' Crédito Loja
        ''' </summary>
        CreditoLoja = 5
        ''' <summary>
        ''' Vale Alimentação
        ''' </summary>
        ValeAlimentacao = 10
        ''' <summary>
        ''' Vale Refeição
        ''' </summary>
        ValeRefeicao = 11
        ''' <summary>
        ''' Vale Presente
        ''' </summary>
        ValePresente = 12
        ''' <summary>
        ''' Vale Combustível
        ''' </summary>
        ValeCombustivel = 13
        ''' <summary>
        ''' Pix
        ''' </summary>
        PIX = 17
        ''' <summary>
        ''' Outros
        ''' </summary>
        Outros = 99

    End Enum
#End Region

#Region "BOTÕES DE CONSULTA | FUNCÕES"

    ''' <summary>
    ''' Single entry point for shortcut keys. The Alt-specific block runs first, then every key goes
    ''' through the general Select, so a key not handled by one block can still reach the other.
    ''' </summary>
    Private Sub FormCheckOut_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' A previous key is still being processed, for example while one of its modal dialogs
        ' pumps messages, so this press is dropped after letting pending messages run.
        If _bPopKeyAll Then
            System.Windows.Forms.Application.DoEvents()
            Return
        End If

        Dim bRet As Boolean = False
        ' Both dialogs are created on every key press, used or not, and always disposed in the
        ' Finally block.
        Dim FormManual As New FormManual
        Dim FormDadosVda As New FormDadosVda

        _bPopKeyAll = True

        Try


            ' The Select further down also runs for the same KeyValue whatever the modifiers are,
            ' so Alt+F10 returns after showing this message instead of reaching the F10 case.
            If e.Modifiers = Keys.Alt Then

                ' e.Modifiers = Keys.Alt is an exact match, so Alt combined with Ctrl or Shift
                ' skips this whole block.
                Select Case e.KeyCode

                    Case Keys.F10

                        MessageBox.Show("TiraTeima em Desenvolvimento")
                        Return

                    Case Keys.F ' alt + f = instancia o formulario de clientes

                        'Soh aceita adicionar cliente com paaf
                        If _bPaf Then

                            'Para abrir o formulario de CLIENTE 
                            If _drCaixa IsNot Nothing Then

                                ' Only terminals whose FLG_TIPO_TERMINAL is "F" open the customer
                                ' form; any other value does nothing here.
                                If _drCaixa("FLG_TIPO_TERMINAL").ToString = "F" Then

                                    ' The argument is built as a fixed prefix, a pipe, then the
                                    ' terminal code and description separated by a semicolon.
                                    GeraPaf.ClassFuncoes.Executar(Me, "REQUISITOVII|" & _drCaixa("COD_TERMINAL").ToString & ";" _
                                                  & _drCaixa("DSC_TERMINAL").ToString)
                                End If

                            End If

                        End If

                    Case Keys.G ' alt + g = abre gaveta

                        ' If the drawer was already requested during this key event it is not
                        ' requested again; Finally resets the flag.
                        If _bGaveta = True Then Exit Select

                        _bGaveta = True

                        FuncoesClass.AbreGaveta(Me, _drCaixa, _oComandoLocal, NroVendaTextBox.Text.Trim, _bEcf)

                    Case Keys.N 'ALT+N

                        ' Alt+N needs at least one item in the grid and an identified customer in
                        ' oCliDataRow; otherwise it shows a warning or does nothing.
                        If ProdutoDataGridView.RowCount > 0 Then
                            If oCliDataRow Is Nothing Then
                                MessageBox.Show(Me, "Para Essa Função é Necessário Identificar Cliente!",
                                                "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Select
                            End If
                            FormManual.ShowDialog(Me)
                            ' An empty note from the dialog leaves the previous _sManual value
                            ' unchanged.
                            If FormManual._sNota.Trim = String.Empty Then Exit Select

                            _sManual = FormManual._sNota

                        End If

                    Case Keys.M 'Dados da Vendas

                        If ProdutoDataGridView.RowCount > 0 Then

                            ' The sales-data dialog gets the sale number, a reference to the live
                            ' product grid and _bCheck set to True before it opens modally.
                            FormDadosVda._sNroVda = NroVendaTextBox.Text
                            FormDadosVda._ProdGrid = ProdutoDataGridView
                            FormDadosVda._bCheck = True
                            FormDadosVda.ShowDialog(Me)

                        End If

                End Select

            End If


            ' Runs for every key whatever the modifiers, which is why the E case checks for Alt
            ' itself.
            Select Case e.KeyCode

                Case Keys.E

                    ' Reads the live modifier state with an exact comparison, so only plain Alt+E
                    ' starts Entrega; E alone or Ctrl+Alt+E does nothing.
                    If Control.ModifierKeys = Keys.Alt Then
                        Entrega()
                    End If

                Case Keys.Escape

                    ' Escape restarts the sale only when the total-discount box does not have
                    ' focus and the sale number box is disabled.
                    If PerDescTotTextBox.Focused = False AndAlso NroVendaTextBox.Enabled = False Then
                        Recomeca()
                    End If

                Case Keys.F2
                    F2Button_Click(sender, New System.EventArgs)

                Case Keys.F3

                    'CONSULTA PRODUTOS
                    F3Button.Focus()
                    F3Button_Click(sender, New System.EventArgs)


                ' F4 first tries to use the product box as a quantity: the text must be above 0
                ' and at most 999.999, so "12" moves to QtdTextBox while "1000" or "0" falls
                ' through to F4Button_Click.
                Case Keys.F4

                    'ESSA IMPLEMENTAÇÃO ATENDE UM CLIENTE ONDE O PESSOAL
                    'CHEGA E DIA PRA SER POSTO COMO DEFAULT  UMA  QUANTIDADE, PODE SER COLOCADO EM PRODUTO
                    'COMO PARAMETRO E O PESSOAL IRÁ COLOCANDO A QDE NO TEXTBOX PRODUTO SEM PRECISAR ESTAR
                    'INFORMANDO NOS TEXTBOX QUANTIDADE

                    'UMA OBSERVAÇÃO TAMBÉM É QUE QUANDO TEM FLG_DIGITA_QUANTIDADE COMO "S" A QUANTIDADE É 
                    'INFORMADO NO PRODUTOS E SOH DEPOIS QUE É INFORMADO F4

                    If ProdutoTextBox.Focused AndAlso F4Button.ForeColor = Color.Black AndAlso _drCaixa("FLG_DIGITA_QUANTIDADE").ToString = "N" AndAlso
                       objAUX.IXROVELStrToFloat(ProdutoTextBox.Text.Trim) > 0 AndAlso
                       objAUX.IXROVELStrToFloat(ProdutoTextBox.Text.Trim) <= 999.999 Then

                        'PASSA A QUANTIDADE PARA O QTDTEXTBOX
                        QtdTextBox.Text = objAUX.FormatDec(ProdutoTextBox.Text, iCasasQtd, True)

                        'APÓS PASSAR A QUANTIDADE PRO QTD LIMPA O PRODUTO PODENDO SER INFORMADO
                        'UM PRODUTO OU ENTÃO QUANTIDADE DEPOIS 
                        ProdutoTextBox.Text = String.Empty

                        ' Marks that the typed quantity was consumed, which suppresses the normal
                        ' F4 button action below.
                        bRet = True

                    End If

                    'DA PROSEGUIMENTO SE Ñ FOI PASSADA NENHUMA QUANTIDADE VIA * poR PROD 
                    If Not bRet Then F4Button_Click(sender, New System.EventArgs)

                Case Keys.F5
                    F5Button_Click(sender, New System.EventArgs)

                Case Keys.F6
                    F6Button_Click(sender, New System.EventArgs)

                Case Keys.F7
                    F7Button_Click(sender, New System.EventArgs)

                Case Keys.F8
                    F8Button_Click(sender, New System.EventArgs)

                Case Keys.F9
                    ' F9Button_Click receives Nothing as its EventArgs, unlike the other function
                    ' keys, so it must not read e.
                    F9Button_Click(sender, Nothing)

                Case Keys.F10
                    F10Button_Click(sender, New System.EventArgs)

                Case Keys.F11
                    F11Button_Click(sender, New System.EventArgs)

                Case Keys.F12
                    ' F12 acts only with items in the grid and the button enabled; Select moves
                    ' focus to the button before its handler runs, as a mouse click would.
                    If ProdutoDataGridView.Rows.Count > 0 AndAlso F12Button.Enabled Then
                        F12Button.Select()
                        F12Button_Click(sender, New System.EventArgs)
                    End If

            End Select

        Catch ex As Exception
            ' Any failure while dispatching is shown to the user, and the Finally block still
            ' releases the guards and the dialogs.
            MessageBox.Show(Me, ex.Message, "Erro FormCheckOut_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            ' Clearing the guard here lets the next key press be processed even after an
            ' exception.
            _bPopKeyAll = False
            _bGaveta = False
            FormManual.Dispose()
            FormDadosVda.Dispose()

        End Try
    End Sub

    'TRATAMENTO DAS APOSTROFES PRODUTO E CLIENTE

    Private Sub FormCheckOut_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        Try

            'Protege contra digitacaoo de ""'"" no textbox  
            If e.KeyChar = "'" Then e.Handled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCheckOut_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


    Private Sub NroVendaTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NroVendaTextBox.KeyPress

        Try
            'Conversao de letras minusculas para maiusculas!
            If Char.IsLetter(e.KeyChar) Then e.KeyChar = Char.ToUpper(e.KeyChar)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NroVendaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Both discount boxes share this filter and pass a fixed 2 where the quantity and value boxes
    ''' pass iCasasQtd or iCasasVlr.
    ''' </summary>
    Private Sub PerDescTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PerDescTotTextBox.KeyPress, PerDescTextBox.KeyPress

        Try
            FormatVal.Valor(e, CType(sender, TextBox), False, 2)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PerDescTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' When _sBarra is "G" in any case, only digits and control characters such as Backspace are
    ''' accepted; typing "a" shows the message and discards the key. Any other value, including
    ''' empty, lets all characters through.
    ''' </summary>
    Private Sub ProdutoTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutoTextBox.KeyPress

        Try
            'SE O PARAMETRO COD_PRODUTO ESTIVER AONDE F = START POSIÇÃO E G GROUP POSICAO
            'NAO PERMITE DIGITACAO DE LETRAS 

            If _sBarra <> String.Empty AndAlso (_sBarra.ToUpper = "G" AndAlso Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar)) Then
                MessageBox.Show(Me, "Configuração Não Permite Pesquisa por Descrição !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub QtdTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles QtdTextBox.KeyPress

        Try
            FormatVal.Valor(e, QtdTextBox, False, iCasasQtd)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QtdTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


    Private Sub ValorTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ValorTextBox.KeyPress

        Try
            FormatVal.Valor(e, CType(sender, TextBox), False, iCasasVlr)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


    Private Sub VlrDescCxTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles VlrDescCxTextBox.KeyPress

        Try
            FormatVal.Valor(e, CType(sender, TextBox), False, iCasasVlr)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VlrDescCxTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Every edit attempt on any cell is cancelled, so the grid only changes through code.
    ''' </summary>
    Private Sub ProdutoDataGridView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles ProdutoDataGridView.CellBeginEdit

        Try
            e.Cancel = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_CellBeginEdit", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Also called from RowsRemoved with e as Nothing, so this handler relies only on the grid's
    ''' current state and never reads e.
    ''' </summary>
    Private Sub ProdutoDataGridView_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles ProdutoDataGridView.RowsAdded

        Dim oImgAnt As Image

        'SE NÃO TEM PRODUTO NO GRID, COLOCA A IMAGEM 
        If ProdutoDataGridView.Rows.Count = 0 AndAlso ProdutoDataGridView.BackgroundImage Is Nothing Then

            ' The relative path resolves against the process working directory; without the file
            ' the grid keeps no background image.
            If File.Exists("logo_checkout_grid.jpg") Then

                ProdutoDataGridView.BackgroundImage = CarregaLogo()

            End If

            ' Each image is swapped in before the old one is disposed, so the control never holds
            ' a disposed image.
            oImgAnt = LogoPictureBox.Image
            LogoPictureBox.Image = My.Resources.LogoPictureBox_Image
            If oImgAnt IsNot Nothing Then oImgAnt.Dispose()

        ElseIf ProdutoDataGridView.BackgroundImage IsNot Nothing Then

            ' Once the grid has rows, the background logo is removed and the same file's image
            ' moves into LogoPictureBox instead.
            oImgAnt = ProdutoDataGridView.BackgroundImage
            ProdutoDataGridView.BackgroundImage = Nothing
            oImgAnt.Dispose()
            oImgAnt = LogoPictureBox.Image
            LogoPictureBox.Image = CarregaLogo()
            If oImgAnt IsNot Nothing Then oImgAnt.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Reuses the RowsAdded logic so that emptying the grid restores the background logo.
    ''' </summary>
    Private Sub ProdutoDataGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles ProdutoDataGridView.RowsRemoved

        ProdutoDataGridView_RowsAdded(sender, Nothing)

    End Sub

    ''' <summary>
    ''' Copies the file image into a new Bitmap and disposes the original, which releases the GDI+
    ''' lock on the file while the copy stays usable.
    ''' </summary>
    Private Shared Function CarregaLogo() As Image
        Using bmp As New Bitmap("logo_checkout_grid.jpg")
            Return New Bitmap(bmp)
        End Using
    End Function

    ''' <summary>
    ''' The quantity box is checked each time the product box gains focus, so a product entry always
    ''' starts from the quantity FuncoesClass.VerificaQtd leaves there.
    ''' </summary>
    Private Sub ProdutoTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoTextBox.GotFocus

        Try
            FuncoesClass.VerificaQtd(QtdTextBox)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTextBox_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Chooses the rule by the sender's Name, read through late binding and uppercased;
    ''' PerDescTotTextBox has no case and passes through unchanged.
    ''' </summary>
    Private Sub ValidaCasas_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                        Handles QtdTextBox.Validated, ValorTextBox.Validated, _
                                                                PerDescTextBox.Validated, PerDescTotTextBox.Validated

        'Tratamento de campos que podem digitar decimais
        Try
            Select Case sender.name.ToString.ToUpper()

                Case Is = "QTDTEXTBOX"

                    ' With no product loaded in _drProd the quantity is left exactly as typed.
                    If _drProd Is Nothing Then Return

                    ' Non-numeric text or a value of zero or less resets to 1, so "abc" or "0"
                    ' becomes 1 formatted to iCasasQtd places.
                    If Not IsNumeric(QtdTextBox.Text) OrElse Convert.ToDecimal(QtdTextBox.Text) <= 0 Then
                        QtdTextBox.Text = objAUX.FormatDec(1, iCasasQtd, True)
                        QtdTextBox.Select()
                        Return
                    End If

                    ' Quantities above _dQtdConfig are clamped to it: with a limit of 50, typing
                    ' 80 leaves 50 selected in the box.
                    If Convert.ToDecimal(QtdTextBox.Text) > _dQtdConfig Then

                        QtdTextBox.Text = objAUX.FormatDec(_dQtdConfig, iCasasQtd, True)
                        QtdTextBox.Focus()
                        QtdTextBox.SelectAll()

                    End If

                    ' Any accepted quantity is reformatted to iCasasQtd decimal places.
                    QtdTextBox.Text = objAUX.FormatDec(QtdTextBox.Text, iCasasQtd, True)

                Case Is = "PERDESCTEXTBOX"
                    ' OrElse keeps Convert.ToDecimal from running on empty text; empty or negative
                    ' becomes 0 with two decimals, and other non-numeric text throws and is
                    ' reported by the Catch.
                    If PerDescTextBox.Text = String.Empty OrElse Convert.ToDecimal(PerDescTextBox.Text) < 0 Then
                        PerDescTextBox.Text = objAUX.FormatDec(0, 2, True)
                        PerDescTextBox.Select()
                    End If

                Case Is = "VALORTEXTBOX"
                    Call Valor()

                Case Else

                    'NAO HA TRATAMENTO 

            End Select


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValidaCasas_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Confirms the seller when the seller box loses focus, then locks the box and enables product
    ''' entry.
    ''' </summary>
    Private Sub VendedorTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles VendedorTextBox.Validated

        Dim sVend As String
        Dim bRet As Boolean = False
        Dim sSql As String
        Dim dtVend As New DataTable

        Try
            If VendedorTextBox.Enabled Then


                'para formularios que tem km
                If Not F11Button.Focused AndAlso Not F12Button.Focused AndAlso Not F6Button.Focused AndAlso
                    Not F9Button.Focused AndAlso Not F5Button.Focused AndAlso Not F3Button.Focused AndAlso
                    Not PbmButton.Focused Then

                    sVend = Trim(VendedorTextBox.Text)

                    ' An empty seller code leaves bRet False, which leads to the access-denied
                    ' path.
                    If sVend <> String.Empty Then
                        bRet = Autoriza_Modulo_Funcao(560, sVend, sCodLoja, _oComandoLocal.Connection, False, "", False)
                    End If

                    If Not bRet Then

                        ' BeginInvoke defers the refocus until the current focus change has
                        ' finished; a direct Select inside Validated could be overridden by it.
                        BeginInvoke(New MethodInvoker(AddressOf VendedorTextBox.Select))
                        VendedorTextBox.SelectAll()
                        MessageBox.Show(Me, "Acesso Não Permitido.", "Atenção",
                                                         MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else

                        ' On success the text becomes the trimmed COD_USUARIO_SISTEMA from the row
                        ' and the label shows its description; if the lookup fails the box is
                        ' still locked below.
                        If FuncoesClass.Vendedor(sVend, _oComandoLocal, Me._drVendedor, True, False) Then

                            VendedorTextBox.Text = Me._drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
                            DscVendedorLabel.Text = Me._drVendedor("DSC_USUARIO_SISTEMA").ToString

                        End If

                        VendedorTextBox.Enabled = False
                        ' F7 is enabled only when the terminal's FLG_ALTERA_VENDEDOR is "S".
                        F7Button.Enabled = Me._drCaixa("FLG_ALTERA_VENDEDOR").ToString = "S"

                        ProdutoTextBox.Enabled = True
                        ProdutoTextBox.Focus()
                        ProdutoTextBox.Select()
                        ProdutoTextBox.SelectAll()

                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VendedorTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub VlrDescCxTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
                                            Handles VlrDescCxTextBox.Validated

        'FUNÇÃO NÃO ATIVIDA

    End Sub

#End Region ' BOTÕES DE CONSULTA | FUNCÕES

End Class

#Region "Classe pra Controlar a Reativação dos Controles"
''' <summary>
''' Holds a control together with a Boolean Enabled value: public fields, no behaviour.
''' </summary>
Public Class Controles
    Public oControl As Control
    Public Enabled As Boolean
End Class
#End Region


#Region "Metodos de Extensoes"

Public Module Extensoes
    ''' <summary>
    ''' Deep-copies obj by serializing it to memory with BinaryFormatter and reading it back. T and
    ''' every object it references must be marked Serializable, or Serialize throws.
    ''' </summary>
    Public Function CloneObjectSerializable(Of T)(ByVal obj As T) As T
        Dim ms As New System.IO.MemoryStream()
        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        formatter.Serialize(ms, obj)
        ' The stream is rewound to its start, because Deserialize reads from the current position,
        ' which Serialize left at the end.
        ms.Position = 0
        CloneObjectSerializable = CType(formatter.Deserialize(ms), T)
        ms.Close()
    End Function
End Module


#End Region
