Imports FormFabricante
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P045

    ''' <summary>
    ''' The manufacturer and people register as the Cadastro menu opens it (FormFor001, _bPessoas),
    ''' saving through its own SQL (CommandFabricante) into the stand-in's TB_FABRICANTE.
    ''' </summary>
    Public Class FabricanteTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Opens the register on an empty TB_FABRICANTE plus the rows in aLinhas (code, name, type, status),
        ''' with the company's automatic supplier code on ("S") or off; oBusca answers the search that opens first.
        ''' </summary>
        Private Sub Abrir(ByVal bPessoas As Boolean, ByVal sCodigoAuto As String, ByVal aLinhas()() As String, ByVal oBusca As Roteiro.Passo, ByVal aPassos() As Roteiro.Passo, ByVal verificar As Action(Of Programa), Optional ByVal preparar As Action(Of Programa) = Nothing)
            Dim oForm As New FormFor001 With {._bPessoas = bPessoas}
            Using oPrograma As New Programa(oBanco, "1")
                Dim dt As New DataTable
                For Each sColuna As String In {"DTA_FATURAMENTO", "COD_LOJA", "FLG_CODIGO_FORNECEDOR"}
                    dt.Columns.Add(sColuna, If(sColuna = "DTA_FATURAMENTO", GetType(Date), GetType(String)))
                Next
                Auxiliares.Publicas.drEmpresa = dt.Rows.Add(New Date(2024, 3, 20), "1", sCodigoAuto)
                ' The program's own load of its fixed tables (types, states), as its first start runs it.
                oPrograma.Executar(Auxiliares.Script.Alimenta_Tabelas(False), "@CODLOJA", "1")
                oPrograma.Executar("DELETE FROM TB_FABRICANTE DELETE FROM TB_OCORRENCIA DELETE FROM TB_ARQUIVO_LAYOUT DELETE FROM TB_ARQUIVO_FTP DELETE FROM TB_ARQUIVO_EMAIL")
                For Each aLinha In aLinhas
                    oPrograma.Executar("INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, DSC_ESPECIALISTA, COD_TIPO_FABRICANTE, STATUS_FABRICANTE, FLAG_PRECO, FLAG_SISTEMA_PRECO, FLAG_PEDIDO, FLAG_SISTEMA_PEDIDO, FLAG_NOTA, FLAG_SISTEMA_NOTA, FLAG_CONSIGNADO, FLAG_PEDIDO_TXT, DSC_PEDIDO_PROGRAMA) " &
                                       "VALUES (@COD, @DSC, @DSC + ' LTDA', '', @TIPO, @STATUS, 'N', 'N', 'N', 'N', 'N', 'N', 'N', 'N', '')",
                                       "@COD", aLinha(0), "@DSC", aLinha(1), "@TIPO", aLinha(2), "@STATUS", aLinha(3))
                Next
                If preparar IsNot Nothing Then preparar(oPrograma)
                Roteiro.Durante(Function() oForm.ShowDialog(), {oBusca}.Concat(aPassos).ToArray)
                verificar(oPrograma)
            End Using
        End Sub

        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return Roteiro.Na(Of FormFor001)(acao)
        End Function

        Private Shared Function Busca(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return Roteiro.Na(Of Almevik.Formsl001)(acao)
        End Function

        ''' <summary>The search the screen opens first, left with F9: the first record of the register is shown, or a new one begun.</summary>
        Private Shared ReadOnly Sair As Roteiro.Passo = Busca(Sub(f) Roteiro.Tecla(f, Keys.F9))

        Private Shared Function Texto(ByVal oForm As Form, ByVal sNome As String) As String
            Return Roteiro.Controle(Of Control)(oForm, sNome).Text
        End Function

        Private Shared Sub Preencher(ByVal oForm As Form, ParamArray aCampos() As String)
            For i As Integer = 0 To aCampos.Length - 1 Step 2
                Roteiro.Controle(Of Control)(oForm, aCampos(i)).Text = aCampos(i + 1)
            Next
        End Sub

        ''' <summary>F4 takes the first free code when the company numbers automatically; F12 inserts the manufacturer, active.</summary>
        <Fact>
        Public Sub FabricanteNovoRecebeCodigoAutomaticoEGrava()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"}), ({"2", "BAYER", "A", "A"})}, Sair,
                  {Tela(Sub(f)
                            Roteiro.Tecla(f, Keys.F4)
                            Assert.Equal("3", Texto(f, "CodigoTextBox"))
                            Preencher(f, "DescricaoTextBox", "MEDLEY", "RazaoTextBox", "MEDLEY FARMA LTDA", "TipoFabComboBox", "FABRICANTE",
                                      "TelNroTextBox", "33334444", "EstadoComboBox", "SANTA CATARINA")
                            Roteiro.Tecla(f, Keys.F12)
                            Assert.Equal("ATIVO", Texto(f, "StatusLabel"))
                            Assert.False(Roteiro.Controle(Of Button)(f, "AtivaButton").Enabled)
                            Roteiro.Tecla(f, Keys.F9)
                        End Sub)},
                  Sub(p)
                      With p.Executar("SELECT DSC_FANTASIA, DSC_RAZAO, COD_TIPO_FABRICANTE, NRO_TELEFONE, UF, STATUS_FABRICANTE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '3'").Rows(0)
                          Assert.Equal("MEDLEY", .Item("DSC_FANTASIA"))
                          Assert.Equal("MEDLEY FARMA LTDA", .Item("DSC_RAZAO"))
                          Assert.Equal("A", .Item("COD_TIPO_FABRICANTE"))
                          Assert.Equal("33334444", .Item("NRO_TELEFONE"))
                          Assert.Equal("SC", .Item("UF"))
                          Assert.Equal("A", .Item("STATUS_FABRICANTE"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>An edit of the record shown is saved when the screen is left and confirmed, and logged as an occurrence.</summary>
        <Fact>
        Public Sub FabricanteAlteradoGravaELogaAOcorrencia()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f)
                            Assert.Equal("1", Texto(f, "CodigoTextBox"))
                            Preencher(f, "DescricaoTextBox", "ACHE LABS", "CidadeTextBox", "GUARULHOS")
                            Roteiro.Tecla(f, Keys.F9)
                        End Sub),
                   Roteiro.Aviso("Confirma Alterações", "Yes")},
                  Sub(p)
                      With p.Executar("SELECT DSC_FANTASIA, DSC_MUNICIPIO FROM TB_FABRICANTE WHERE COD_FABRICANTE = '1'").Rows(0)
                          Assert.Equal("ACHE LABS", .Item("DSC_FANTASIA"))
                          Assert.Equal("GUARULHOS", .Item("DSC_MUNICIPIO"))
                      End With
                      Assert.Contains("Descrição ACHE Alterada Para ACHE LABS", CStr(p.Executar("SELECT DSC_OCORRENCIA FROM TB_OCORRENCIA").Rows(0)(0)))
                  End Sub)
        End Sub

        ''' <summary>Excluir answered No leaves the button usable; confirmed, it marks the manufacturer inactive (E) and the row stays.</summary>
        <Fact>
        Public Sub FabricanteExcluidoFicaInativo()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f) Roteiro.Controle(Of Button)(f, "ExcluirButton").PerformClick()),
                   Roteiro.Aviso("Confirma Exclusão ? 1 - ACHE", "No"),
                   Tela(Sub(f) Roteiro.Controle(Of Button)(f, "ExcluirButton").PerformClick()),
                   Roteiro.Aviso("Confirma Exclusão ? 1 - ACHE", "Yes"),
                   Tela(Sub(f)
                            Assert.Equal("INATIVO", Texto(f, "StatusLabel"))
                            Roteiro.Tecla(f, Keys.F9)
                        End Sub)},
                  Sub(p) Assert.Equal("E", p.Executar("SELECT STATUS_FABRICANTE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '1'").Rows(0)(0)))
        End Sub

        ''' <summary>
        ''' The people register skips manufacturers, offers only the people types and takes a typed code
        ''' when the company numbers by hand.
        ''' </summary>
        <Fact>
        Public Sub PessoaCadastradaComCodigoDigitado()
            Abrir(True, "N", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f)
                            Assert.Equal("", Texto(f, "CodigoTextBox"))
                            Assert.Equal({"CONTADOR", "OUTROS"}, Roteiro.Controle(Of ComboBox)(f, "TipoFabComboBox").Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray)
                            Preencher(f, "CodigoTextBox", "50", "DescricaoTextBox", "JOAO", "RazaoTextBox", "JOAO DA SILVA", "TipoFabComboBox", "OUTROS", "CInternoTextBox", "123")
                            Roteiro.Tecla(f, Keys.F12)
                            Roteiro.Tecla(f, Keys.F9)
                        End Sub)},
                  Sub(p)
                      With p.Executar("SELECT DSC_FANTASIA, COD_TIPO_FABRICANTE, COD_INTERNO, STATUS_FABRICANTE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '50'").Rows(0)
                          Assert.Equal("JOAO", .Item("DSC_FANTASIA"))
                          Assert.Equal("O", .Item("COD_TIPO_FABRICANTE"))
                          Assert.Equal("123", .Item("COD_INTERNO"))
                          Assert.Equal("A", .Item("STATUS_FABRICANTE"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>A person found through the search is changed with F12 and then deleted.</summary>
        <Fact>
        Public Sub PessoaAlteradaEExcluida()
            Abrir(True, "S", {({"1", "ACHE", "A", "A"}), ({"60", "MARIA", "O", "A"})},
                  Busca(Sub(f)
                            Roteiro.Controle(Of Control)(f, "pesquisaTextBox").Text = "MAR"
                            Roteiro.Tecla(f, Keys.Enter)
                        End Sub),
                  {Roteiro.Na(Of Almevik.FormbrowsePrd)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of DataGridView)(f, "DataGrid"), Keys.Enter)),
                   Tela(Sub(f)
                            Assert.Equal("60", Texto(f, "CodigoTextBox"))
                            Preencher(f, "EspecialidadeTextBox", "DENTISTA")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Confirma Alterações", "Yes"),
                   Tela(Sub(f) Roteiro.Controle(Of Button)(f, "ExcluirButton").PerformClick()),
                   Roteiro.Aviso("Confirma Exclusão ? 60 - MARIA", "Yes"),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(p)
                      With p.Executar("SELECT DSC_ESPECIALISTA, STATUS_FABRICANTE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '60'").Rows(0)
                          Assert.Equal("DENTISTA", .Item("DSC_ESPECIALISTA"))
                          Assert.Equal("E", .Item("STATUS_FABRICANTE"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>A blank code and a code already in use are refused at F12 with their messages; nothing is inserted.</summary>
        <Fact>
        Public Sub CodigoVazioOuRepetidoNaoGrava()
            Abrir(False, "N", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f)
                            Roteiro.Tecla(f, Keys.F4)
                            Preencher(f, "DescricaoTextBox", "NOVO", "TipoFabComboBox", "FABRICANTE")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Código de Fabricante Inválido"),
                   Tela(Sub(f)
                            Preencher(f, "CodigoTextBox", "1")
                            Roteiro.Tecla(f, Keys.F12)
                        End Sub),
                   Roteiro.Aviso("Código Já Utilizado Para ACHE"),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                   Roteiro.Aviso("Cancela  Cadastro de Fabricante", "Yes")},
                  Sub(p)
                      With p.Executar("SELECT COD_FABRICANTE, DSC_FANTASIA FROM TB_FABRICANTE")
                          Assert.Equal(1, .Rows.Count)
                          Assert.Equal("ACHE", .Rows(0)("DSC_FANTASIA"))
                      End With
                  End Sub)
        End Sub

        ''' <summary>Desconto: 12,5 typed through the display over the screen's 0,00 is kept, asked for with F12 and given to the supplier's products.</summary>
        <Fact>
        Public Sub DescontoDigitadoVaiParaOsProdutos()
            Using oPrograma As New Programa(oBanco, "1")
                oPrograma.Executar("DELETE FROM TB_PRODUTO_FORNECEDOR WHERE COD_PRODUTO = '7891000000451' DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7891000000451' " &
                                   "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, DESCONTO_MAXIMO) VALUES ('1', '7891000000451', 0) " &
                                   "INSERT INTO TB_PRODUTO_FORNECEDOR (COD_PRODUTO, COD_FABRICANTE, COD_LOJA, STATUS_PROFAB) VALUES ('7891000000451', '1', '1', 'A')")
                Dim oForm As New FormDsc000 With {.ManufacturerCode = "1", .sloja = "1"}
                Roteiro.Durante(Function() oForm.ShowDialog(),
                                New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormDsc000 AndAlso Roteiro.Mostrada(f),
                                                        .Faz = Sub(f)
                                                                   Teclado.Digita(f, "12,5")
                                                                   Teclado.Envia(f, "F12")
                                                               End Sub},
                                Roteiro.Aviso("Altera Desconto Máximo dos Produtos Para: 12,50% ?", "Yes"))
                Assert.Equal(12.5D, CDec(oPrograma.Executar("SELECT DESCONTO_MAXIMO FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '7891000000451'").Rows(0)(0)))
            End Using
        End Sub

        ''' <summary>Raises a control's protected event method (OnMouseClick, OnGotFocus, OnValidated) as the user's click or focus change would.</summary>
        Private Shared Sub Evento(ByVal oControle As Control, ByVal sMetodo As String)
            Dim oArgs As EventArgs = If(sMetodo = "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), EventArgs.Empty)
            GetType(Control).GetMethod(sMetodo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControle, {oArgs})
        End Sub

        ''' <summary>
        ''' On the order layout screen (F11): the incoming file's transfer settings saved with F12, then in its
        ''' header the grid's field sDescricao placed at columns 1 to 3 with the fixed text sFixo. The test stands
        ''' for the user's focus: the field ends as the separator's Validated ends it, and the grid that takes the
        ''' focus back validates none of the emptied boxes.
        ''' </summary>
        Private Shared Sub DefinirCampo(ByVal f As Form, ByVal sDescricao As String, ByVal sFixo As String)
            Evento(Roteiro.Controle(Of Control)(f, "EntradaRadioButton"), "OnMouseClick")
            Preencher(f, "FtpTextBox", "ftp.fornecedor.local", "UsuarioTextBox", "loja", "TimerTextBox", "5")
            Roteiro.Tecla(f, Keys.F12)
            Evento(Roteiro.Controle(Of Control)(f, "CabecalhoRadioButton"), "OnMouseClick")
            Dim oGrade = Roteiro.Controle(Of DataGridView)(f, "CampoDataGridView")
            oGrade.CausesValidation = False
            oGrade.CurrentCell = oGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Descricao").Value) = sDescricao).Cells("Descricao")
            ' Enter as the grid's KeyDown handler takes it; the grid's own Enter handling (next row) is left out.
            f.GetType.GetMethod("CampoDataGridView_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {oGrade, New KeyEventArgs(Keys.Enter)})
            Evento(Roteiro.Controle(Of Control)(f, "InicioTextBox"), "OnGotFocus")
            Preencher(f, "DescricaoTextBox", sFixo, "InicioTextBox", "1", "FinalTextBox", "3", "TamanhoTextBox", "3")
            Evento(Roteiro.Controle(Of Control)(f, "SeparadorPanel"), "OnValidated")
        End Sub

        ''' <summary>
        ''' On the order layout screen (F11): the incoming file's transfer settings saved with F12, then in its
        ''' header the grid's field sDescricao clicked and opened with Enter, and its description sFixo, start 1,
        ''' end 3 and size sTamanho typed through the display, each box left with Enter (Enter on the size 3 ends the field).
        ''' </summary>
        Private Shared Sub DigitarCampo(ByVal f As Form, ByVal sDescricao As String, ByVal sFixo As String, Optional ByVal sTamanho As String = "3")
            Evento(Roteiro.Controle(Of Control)(f, "EntradaRadioButton"), "OnMouseClick")
            Preencher(f, "FtpTextBox", "ftp.fornecedor.local", "UsuarioTextBox", "loja", "TimerTextBox", "5", "FtpSenhaTextBox", SenhaLonga)
            Roteiro.Tecla(f, Keys.F12)
            Evento(Roteiro.Controle(Of Control)(f, "CabecalhoRadioButton"), "OnMouseClick")
            DigitarLinha(f, sDescricao, sFixo, "1", "3", sTamanho)
        End Sub

        ''' <summary>
        ''' In the header shown, the grid's field sDescricao clicked and opened with Enter, and aTextos typed through the
        ''' display into the boxes in the order the field opens them, each left with Enter; an empty text keeps the box's value.
        ''' </summary>
        Private Shared Sub DigitarLinha(ByVal f As Form, ByVal sDescricao As String, ParamArray aTextos() As String)
            Dim oGrade = Roteiro.Controle(Of DataGridView)(f, "CampoDataGridView")
            Dim iLinha As Integer = oGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Descricao").Value) = sDescricao).Index
            oGrade.FirstDisplayedScrollingRowIndex = iLinha
            Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(oGrade.Columns("Descricao").Index, iLinha, True))
            Teclado.Tecla(f, "Return")
            Assert.Equal(sDescricao, CStr(oGrade.CurrentRow.Cells("Descricao").Value))
            For Each sTexto As String In aTextos
                Teclado.Tecla(f, "ctrl+a")
                If sTexto <> "" Then Teclado.Digita(f, sTexto)
                Teclado.Tecla(f, "Return")
            Next
        End Sub

        ''' <summary>An FTP password longer than 30 characters, typed in DigitarCampo.</summary>
        Private Const SenhaLonga As String = "senha-do-fornecedor-com-40-caracteres-ok"

        ''' <summary>A header with its identifier field is saved with F12: the transfer settings and the record's field in its place.</summary>
        <Fact>
        Public Sub LayoutDoArquivoGravadoComIdentificador()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F11)),
                   Roteiro.Na(Of FormLay001)(Sub(f)
                                                 DigitarCampo(f, "IDENTIFICADOR", "PED")
                                                 Assert.Equal("SSS", Texto(f, "RegistroLabel"))
                                                 Roteiro.Tecla(f, Keys.F12)
                                                 Assert.Equal({"REGISTRO 1", "ADICIONAR"}, Roteiro.Controle(Of ComboBox)(f, "RegistrosComboBox").Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray)
                                                 Roteiro.Tecla(f, Keys.F9)
                                             End Sub),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(p)
                      With p.Executar("SELECT DSC_ARQUIVO_FTP, DSC_USUARIO, TMP_COMUNICACAO, CONVERT(VARCHAR(MAX), PWD_ARQUIVO_FTP) AS SENHA FROM TB_ARQUIVO_FTP WHERE COD_FABRICANTE = '1' AND FLAG_ARQUIVO_FTP = 'E'").Rows(0)
                          Assert.Equal("ftp.fornecedor.local", .Item("DSC_ARQUIVO_FTP"))
                          Assert.Equal(SenhaLonga, .Item("SENHA"))
                          Assert.Equal("loja", .Item("DSC_USUARIO"))
                          Assert.Equal(5, CInt(.Item("TMP_COMUNICACAO")))
                      End With
                      With p.Executar("SELECT DSC_DESCRICAO, NUM_INICIO, NUM_FINAL, FLAG_REGISTRO, QTA_REGISTRO, TB_CAMPOS.IDE_CAMPO FROM TB_ARQUIVO_LAYOUT " &
                                      "JOIN TB_CAMPOS ON TB_CAMPOS.COD_CAMPO = TB_ARQUIVO_LAYOUT.COD_CAMPO WHERE FLAG_ARQUIVO_LAYOUT = 'E'")
                          Assert.Equal(1, .Rows.Count)
                          Assert.Equal("PED", .Rows(0)("DSC_DESCRICAO"))
                          Assert.Equal("1|3|C|1|12", String.Join("|", CStr(.Rows(0)("NUM_INICIO")), CStr(.Rows(0)("NUM_FINAL")), .Rows(0)("FLAG_REGISTRO"), CStr(.Rows(0)("QTA_REGISTRO")), CStr(.Rows(0)("IDE_CAMPO"))))
                      End With
                  End Sub)
        End Sub

        ''' <summary>
        ''' Excluir on record 2 of the incoming file's layout (FTP entry 2, three records), confirmed: its rows go and
        ''' record 3 becomes 2. The price file's layout of the same manufacturer, kept under FTP entry 1 (the number
        ''' that is also the manufacturer's code), keeps its three records.
        ''' </summary>
        <Fact>
        Public Sub RegistroExcluidoRenumeraSoOLayoutDoArquivo()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F11)),
                   Roteiro.Na(Of FormLay001)(Sub(f)
                                                 Dim oEntrada = Roteiro.Controle(Of Control)(f, "EntradaRadioButton")
                                                 Teclado.Clica(oEntrada, oEntrada.ClientRectangle)
                                                 Dim oCombo = Roteiro.Controle(Of ComboBox)(f, "RegistrosComboBox")
                                                 Assert.Equal({"REGISTRO 1", "REGISTRO 2", "REGISTRO 3", "ADICIONAR"}, oCombo.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray)
                                                 oCombo.SelectedItem = "REGISTRO 2"
                                                 Dim oExcluir = Roteiro.Controle(Of Button)(f, "ExcluirButton")
                                                 Teclado.Clica(oExcluir, oExcluir.ClientRectangle)
                                             End Sub),
                   Roteiro.Aviso("Confirma Exclusão REGISTRO 2?", "Yes"),
                   Roteiro.Na(Of FormLay001)(Sub(f)
                                                 Assert.Equal({"REGISTRO 1", "REGISTRO 2", "ADICIONAR"}, Roteiro.Controle(Of ComboBox)(f, "RegistrosComboBox").Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray)
                                                 f.DialogResult = DialogResult.Cancel
                                             End Sub),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(p)
                      Dim dt = p.Executar("SELECT COD_ARQUIVO_FTP, FLAG_ARQUIVO_LAYOUT, QTA_REGISTRO, DSC_DESCRICAO FROM TB_ARQUIVO_LAYOUT ORDER BY COD_ARQUIVO_FTP, QTA_REGISTRO")
                      Assert.Equal({"1|P|1|P1", "1|P|2|P2", "1|P|3|P3", "2|E|1|E1", "2|E|2|E3"},
                                   dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", CInt(r(0)), r(1), CInt(r(2)), r(3))).ToArray)
                  End Sub,
                  Sub(p)
                      p.Executar("SET IDENTITY_INSERT TB_ARQUIVO_FTP ON " &
                                 "INSERT INTO TB_ARQUIVO_FTP (IDE_ARQUIVO_FTP, COD_FABRICANTE, DSC_ARQUIVO_FTP, DSC_USUARIO, FLAG_ARQUIVO_FTP, TMP_COMUNICACAO, FLG_PASSIVE, FLG_COMUNICACAO) " &
                                 "VALUES (1, '1', 'ftp.precos.local', 'loja', 'P', 0, 'N', 'F'), (2, '1', 'ftp.pedidos.local', 'loja', 'E', 5, 'N', 'F') " &
                                 "SET IDENTITY_INSERT TB_ARQUIVO_FTP OFF")
                      For Each aLayout In {({"1", "P"}), ({"2", "E"})}
                          For iRegistro As Integer = 1 To 3
                              p.Executar("INSERT INTO TB_ARQUIVO_LAYOUT (COD_ARQUIVO_FTP, COD_CAMPO, DSC_DESCRICAO, NUM_INICIO, NUM_FINAL, NUM_TAMANHO, FLAG_ARQUIVO_LAYOUT, FLAG_REGISTRO, QTA_REGISTRO, NUM_SEQ) " &
                                         "VALUES (@FTP, 1, @DSC, '1', '3', '3', @FLAG, 'C', @REG, 1)",
                                         "@FTP", aLayout(0), "@DSC", aLayout(1) & iRegistro, "@FLAG", aLayout(1), "@REG", iRegistro)
                          Next
                      Next
                  End Sub)
        End Sub

        ''' <summary>
        ''' A size that doesn't fit start and end is refused ("Valor Inválido !"); corrected in its box (clicked, typed through
        ''' the display), Enter places the field, with no second message.
        ''' </summary>
        <Fact>
        Public Sub TamanhoRecusadoECorrigidoColocaOCampo()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F11)),
                   Roteiro.Na(Of FormLay001)(Sub(f)
                                                 DigitarCampo(f, "IDENTIFICADOR", "PED", "4")
                                                 Dim oTamanho As Control = Roteiro.Controle(Of Control)(f, "TamanhoTextBox")
                                                 Teclado.Clica(oTamanho, oTamanho.ClientRectangle)
                                                 Teclado.Tecla(f, "ctrl+a")
                                                 Teclado.Digita(f, "3")
                                                 Teclado.Tecla(f, "Return")
                                                 Assert.Equal("SSS", Texto(f, "RegistroLabel"))
                                                 f.Close()
                                             End Sub),
                   Roteiro.Aviso("Valor Inválido !"),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(p)
                  End Sub)
        End Sub

        ''' <summary>
        ''' With the identifier at 1 to 3 and the order number at 4 to 8 (start, end, fill, size and alignment), a start of 6 typed for
        ''' the supplier's code lies inside the second field but not the first: it is taken and the end box is next.
        ''' </summary>
        <Fact>
        Public Sub InicioDentroDeUmCampoPosteriorAceito()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F11)),
                   Roteiro.Na(Of FormLay001)(Sub(f)
                                                 DigitarCampo(f, "IDENTIFICADOR", "PED")
                                                 DigitarLinha(f, "NÚMERO DO PEDIDO", "4", "8", "", "5", "")
                                                 Assert.Equal("SSSSSSSS", Texto(f, "RegistroLabel"))
                                                 DigitarLinha(f, "CÓDIGO NO FORNECEDOR", "6")
                                                 Assert.Equal("FinalTextBox", f.ActiveControl.Name)
                                                 f.DialogResult = DialogResult.Cancel
                                             End Sub),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(p)
                  End Sub)
        End Sub

        ''' <summary>The layout screen (F11) left at once with F9 through the display closes without a message.</summary>
        <Fact>
        Public Sub LayoutDeixadoComF9()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F11)),
                   Roteiro.Na(Of FormLay001)(Sub(f) Teclado.Tecla(f, "F9")),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(p)
                  End Sub)
        End Sub

        ''' <summary>A header without its identifier field is refused at F12: no field of the record is written.</summary>
        <Fact>
        Public Sub LayoutSemIdentificadorNaoGrava()
            Abrir(False, "S", {({"1", "ACHE", "A", "A"})}, Sair,
                  {Tela(Sub(f) Roteiro.Tecla(f, Keys.F11)),
                   Roteiro.Na(Of FormLay001)(Sub(f)
                                                 DefinirCampo(f, "NÚMERO DO PEDIDO", "")
                                                 Roteiro.Tecla(f, Keys.F12)
                                             End Sub),
                   Roteiro.Aviso("Informe Identificador"),
                   Roteiro.Na(Of FormLay001)(Sub(f) f.Close()),
                   Tela(Sub(f) Roteiro.Tecla(f, Keys.F9))},
                  Sub(p) Assert.Equal(0, p.Executar("SELECT COD_CAMPO FROM TB_ARQUIVO_LAYOUT").Rows.Count))
        End Sub

        ''' <summary>
        ''' The suppliers' list (FormImprime, Enter on its row) asks the type in FormLinha: a click on its F12 button through
        ''' the display and a click on Yes for all types close it, and the list of every supplier is written.
        ''' </summary>
        <Fact>
        Public Sub ListaDeFornecedoresPeloCliqueNoF12DoTipo()
            Dim sRelatorio As String = Nothing
            Using oPrograma As New Programa(oBanco, "1")
                oPrograma.Executar("DELETE FROM TB_FABRICANTE INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, DSC_ESPECIALISTA, COD_TIPO_FABRICANTE, STATUS_FABRICANTE) " &
                                   "VALUES ('7', 'ACHE', 'ACHE LTDA', '', 'A', 'A')")
                P043.Passos.Executar(Sub() Call New FormImprime().ShowDialog(),
                                     P043.Passos.Em(Of FormImprime)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Return")))),
                                     P043.Passos.Em(Of Almevik.FormLinha)(Sub(f)
                                                                               Dim oBotao As Button = P043.Passos.Controle(Of Button)(f, "F12Button")
                                                                               f.BeginInvoke(New Action(Sub() Teclado.Clica(oBotao, oBotao.ClientRectangle)))
                                                                           End Sub),
                                     Function(oTopo) P043.Passos.Mensagem(oTopo) = "Confirma Seleção de Todos os Fornecedores ?" AndAlso
                                                     P043.Passos.Em(Of Form)(Sub(f)
                                                                                 Dim oSim As Button = f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes")
                                                                                 f.BeginInvoke(New Action(Sub() Teclado.Clica(oSim, oSim.ClientRectangle)))
                                                                             End Sub)(oTopo),
                                     Function(oTopo) oTopo.Name = "FormRelatorio" AndAlso P043.Passos.Em(Of Form)(Sub(f)
                                                                                                                   sRelatorio = P043.Passos.Controle(Of TextBox)(f, "RelatorioTextBox").Text
                                                                                                                   Dim oSair As Button = f.Controls.OfType(Of Button).First(Function(b) b.Text = "F9 - Sair")
                                                                                                                   f.BeginInvoke(New Action(Sub() Teclado.Clica(oSair, oSair.ClientRectangle)))
                                                                                                               End Sub)(oTopo),
                                     P043.Passos.Em(Of FormImprime)(Sub(f) f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))))
            End Using
            Assert.Contains("A 7       ACHE", sRelatorio)
        End Sub

    End Class

End Namespace
