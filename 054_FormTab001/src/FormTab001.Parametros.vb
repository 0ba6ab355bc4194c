' Builds the parameter list of the shared command _oComando for saving a record in whichever
' auxiliary table is chosen in TabelaComboBox. The single function reads the form's text boxes and
' the company row drEmpresa and loads them as named parameters. Each table gets its own parameter
' names and mapping of the shared boxes (CodigoTextBox, DescricaoTextBox,
' ComplementoMaskedTextBox, AuxiliarTextBox, FlagOperacaoTextBox). Most tables also get COD_LOJA
' and a last-change value built from DTA_FATURAMENTO. The command text is not set here, so it must
' already match the chosen table before this runs, and the command can only be executed after this
' returns True.
Imports Conexao
Imports Auxiliares
Partial Public Class FormTab001
    Inherits System.Windows.Forms.Form

#Region "Cadastramento"
#Region "Métodos"
    ''' <summary>
    ''' Returns True once the parameters for the selected table are in place, and False after any
    ''' exception, which is shown to the user in a message box rather than rethrown. Callers must
    ''' check the result before executing _oComando, because a failure can leave the collection half
    ''' filled.
    ''' </summary>
    Private Function ParametrosCadastra() As Boolean
        ' One helper instance serves every branch; it turns drEmpresa's DTA_FATURAMENTO into the
        ' @DTAULTALTERACAO value through DToST with False as its second argument.
        Dim oDta As New Auxiliares.Data

        Try
            ' True is set before any work, so a selected value that matches no Case also returns
            ' True. In that case no Clear runs, and the command keeps whatever parameters it held
            ' from the previous call.
            ParametrosCadastra = True

            ' CInt on the combo's SelectedValue picks the branch; a value that cannot be converted
            ' throws InvalidCastException, which the Catch turns into a False result.
            Select Case CInt(TabelaComboBox.SelectedValue)
                Case Tb_Auxiliares.Acompanhamento '----------------------------------------------------------------------------> ACO
                    ' Every branch clears the collection first, so parameters from a previously
                    ' selected table never leak into this one. Parameter names must match the
                    ' placeholders in _oComando's command text exactly.
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODACOMPPRODUTO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCACOMPPRODUTO", DescricaoTextBox.Text.Trim)
                        ' For this table the masked box feeds the flag and AuxiliarTextBox carries
                        ' the product group code, unlike Apresentacao, which reads the group from
                        ' the masked box.
                        .AddWithValue("@FLAGACOMP", ComplementoMaskedTextBox.Text.Trim)
                        .AddWithValue("@CODGRUPOPRODUTO", AuxiliarTextBox.Text.Trim)

                        ' Last-change value comes from the company's billing date in drEmpresa,
                        ' not from the system clock, so every save in one session stamps the same
                        ' value until drEmpresa changes.
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Apresentacao_do_Produto '----------------------------------------------------------------------------> APRESENTACAO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODAPRESENTACAO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCAPRESENTACAO", DescricaoTextBox.Text.Trim)
                        ' Here the product group code is read from ComplementoMaskedTextBox;
                        ' AuxiliarTextBox is not used by this table.
                        .AddWithValue("@CODGRUPOPRODUTO", ComplementoMaskedTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Arquivo_Magnetico '----------------------------------------------------------------------------> ARQUIVOS MAGNETICOS
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODARQUIVOMAGNETICO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCARQUIVOMAGNETICO", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@STATUSMAGNETICO", ComplementoMaskedTextBox.Text.Trim)

                        ' Store code is passed as the raw object from drEmpresa, without trimming
                        ' or conversion, so its type is whatever the data row column holds.
                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Atributo_1 '----------------------------------------------------------------------------> ATRIBUTO1
                    With _oComando.Parameters
                        .Clear()

                        ' Code is passed without Trim for this table (and likewise for Atributo_2,
                        ' Consulta_de_Cheque and Gavetas), so leading or trailing spaces typed by
                        ' the user reach the parameter as they are.
                        .AddWithValue("@CODATRIBUTO1", CodigoTextBox.Text)
                        .AddWithValue("@DSCATRIBUTO1", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Atributo_2 '----------------------------------------------------------------------------> ATRIBUTO2
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODATRIBUTO2", CodigoTextBox.Text)
                        .AddWithValue("@DSCATRIBUTO2", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Balancas '----------------------------------------------------------------------------> BALANCA
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODBALANCA", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCBALANCA", DescricaoTextBox.Text.Trim)
                        ' The masked box supplies the default flag and AuxiliarTextBox an extra
                        ' description, the same two-box layout used by both printer tables.
                        .AddWithValue("@FLGPADRAO", ComplementoMaskedTextBox.Text.Trim)
                        .AddWithValue("@DSCAUXILIAR", AuxiliarTextBox.Text.Trim)

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Classificacao_Fiscal '----------------------------------------------------------------------------> CLASSIFICACOES
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODCLASSIFICACAO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCCLASSIFICACAO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Código_Fiscal_de_Operação_CFOP '----------------------------------------------------------------------------> CFOP
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODCFOP", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCCFOP", DescricaoTextBox.Text.Trim)
                        ' CFOP uses both extra boxes: the masked box supplies the type and
                        ' AuxiliarTextBox the flag.
                        .AddWithValue("@TIPCFOP", ComplementoMaskedTextBox.Text.Trim)
                        .AddWithValue("@FLAGCFOP", AuxiliarTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                        ' @IDECFOP is added only when _drPesquisa holds a row, so the parameter
                        ' count differs depending on whether a row was looked up; the id is passed
                        ' as the raw column object, unlike the interstate branches, which pass a
                        ' string.
                        If _drPesquisa IsNot Nothing Then .AddWithValue("@IDECFOP", _drPesquisa.Item("IDE_CFOP"))
                    End With

                Case Tb_Auxiliares.Consulta_de_Cheque '----------------------------------------------------------------------------> CONSULTA CHEQUE
                    With _oComando.Parameters
                        .Clear()

                        ' Untrimmed code, while the description and status in this branch are
                        ' trimmed.
                        .AddWithValue("@CODCONSULTACHEQUE", CodigoTextBox.Text)
                        .AddWithValue("@DSCCONSULTACHEQUE", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@STATUSCONSULTACHEQUE", ComplementoMaskedTextBox.Text.Trim)

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.eCommerce '----------------------------------------------------------------------------> E-COMMERCE
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODECOMMERCE", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCECOMMERCE", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@STATUSECOMMERCE", ComplementoMaskedTextBox.Text.Trim)

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Endereços_de_Produtos '---------------------------------------------------------------------------> ENDERECOS PRODUTO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODENDERECOPRODUTO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCENDERECOPRODUTO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Gavetas '---------------------------------------------------------------------------> GAVETAS
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODGAVETAS", CodigoTextBox.Text)
                        .AddWithValue("@DSCGAVETAS", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Gerenciador_NFe '----------------------------------------------------------------------------> NFE
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODNFE", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCNFE", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@STATUSNFE", ComplementoMaskedTextBox.Text.Trim)
                        ' NFe and TEF share the parameter name @DSCDESCRICAO, both filled from
                        ' AuxiliarTextBox.
                        .AddWithValue("@DSCDESCRICAO", AuxiliarTextBox.Text.Trim)

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Gerenciador_Tef '---------------------------------------------------------------------------> TEF
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODTEF", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCTEF", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@STATUSTEF", ComplementoMaskedTextBox.Text.Trim)
                        .AddWithValue("@DSCDESCRICAO", AuxiliarTextBox.Text.Trim)

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Grupo_de_Clientes '---------------------------------------------------------------------------> GRUPO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODGRUPO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCGRUPO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Grupo_de_Produtos '---------------------------------------------------------------------------> GRUPO PRODUTO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODGRUPOPRODUTO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCGRUPOPRODUTO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Grupos_de_Comissao '---------------------------------------------------------------------------> GRUPO COMISSAO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODGRUPOCOMISSAO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCGRUPOCOMISSAO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.ICMS_Interestadual_ENTRADA '---------------------------------------------------------------------------> INTERESTADUAL
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODINTERESTADUAL", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCINTERESTADUAL", DescricaoTextBox.Text.Trim)
                        ' Convert.ToDecimal parses with the current culture and throws
                        ' FormatException on an empty box; for example, an empty masked box aborts
                        ' after the first two parameters, shows the error and returns False.
                        .AddWithValue("@PERALIQUOTA", Convert.ToDecimal(ComplementoMaskedTextBox.Text.Trim))
                        ' The ENTRADA and SAIDA branches are identical except for this fixed flag,
                        ' "E" here and "S" in the SAIDA branch, which distinguishes the two
                        ' directions in the same parameter set.
                        .AddWithValue("@FLAGINTERESTADUAL", "E")

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                        ' The interstate id is converted with ToString before being added, so it
                        ' is sent as text whatever the column type is.
                        If _drPesquisa IsNot Nothing Then .AddWithValue("@IDEINTERESTADUAL", _drPesquisa.Item("IDE_INTER_ESTADUAL").ToString)
                    End With

                Case Tb_Auxiliares.ICMS_Interestadual_SAIDA '---------------------------------------------------------------------------> INTERESTADUAL
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODINTERESTADUAL", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCINTERESTADUAL", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@PERALIQUOTA", Convert.ToDecimal(ComplementoMaskedTextBox.Text.Trim))
                        .AddWithValue("@FLAGINTERESTADUAL", "S")

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                        If _drPesquisa IsNot Nothing Then .AddWithValue("@IDEINTERESTADUAL", _drPesquisa.Item("IDE_INTER_ESTADUAL").ToString)
                    End With

                Case Tb_Auxiliares.ICMS_Relacionado '---------------------------------------------------------------------------> INTER LOJA 
                    With _oComando.Parameters
                        .Clear()

                        ' This table has no code or description: the store code comes first, and
                        ' both percentages are parsed from the code and description boxes. No
                        ' last-change value is added here.
                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        ' Both CodigoTextBox and DescricaoTextBox must hold numbers here; text
                        ' such as an empty box throws in Convert.ToDecimal and the function
                        ' returns False.
                        .AddWithValue("@PERORIGEM", Convert.ToDecimal(CodigoTextBox.Text.Trim))
                        .AddWithValue("@PERDESTINO", Convert.ToDecimal(DescricaoTextBox.Text.Trim))
                        ' The state code comes from the masked box, reusing @UF, the same name the
                        ' Unidades_da_Federacao branch uses for its code.
                        .AddWithValue("@UF", ComplementoMaskedTextBox.Text.Trim)
                    End With

                Case Tb_Auxiliares.Impressoras_de_Cheques '---------------------------------------------------------------------------> IMPRESSORAS DE CHEQUE
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODIMPRESSORASCHEQUE", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCIMPRESSORASCHEQUE", DescricaoTextBox.Text.Trim)
                        ' Printer tables send the masked box and AuxiliarTextBox as free text
                        ' (@DSCCOMPLEMENTO, @DSCAUXILIAR), with no numeric conversion.
                        .AddWithValue("@DSCCOMPLEMENTO", ComplementoMaskedTextBox.Text.Trim)
                        .AddWithValue("@DSCAUXILIAR", AuxiliarTextBox.Text.Trim)

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Impressoras_Fiscais '---------------------------------------------------------------------------> IMPRESSORAS FISCAIS
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODIMPRESSORASFISCAL", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCIMPRESSORASFISCAL", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@DSCCOMPLEMENTO", ComplementoMaskedTextBox.Text.Trim)
                        .AddWithValue("@DSCAUXILIAR", AuxiliarTextBox.Text.Trim)

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Linhas_de_Produto '---------------------------------------------------------------------------> LINHA PRODUTO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODLINHAPRODUTO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCLINHAPRODUTO", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@FLAGDESCONTO", ComplementoMaskedTextBox.Text.Trim)
                        ' The discount percentage is optional: a blank box becomes a database
                        ' null, and any other text must parse as a decimal or the save fails.
                        If AuxiliarTextBox.Text.Trim <> String.Empty Then
                            .AddWithValue("@PERDESCONTO", Convert.ToDecimal(AuxiliarTextBox.Text.Trim))
                        Else
                            ' DBNull.Value rather than Nothing is used so that AddWithValue sends
                            ' SQL NULL.
                            .AddWithValue("@PERDESCONTO", DBNull.Value)
                        End If

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Milhagem_Premios '---------------------------------------------------------------------------> MILHAGEM PREMIO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODMILHAGEMPREMIO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCMILHAGEMPREMIO", DescricaoTextBox.Text.Trim)
                        ' The mileage quantity is also optional, but unlike the line discount a
                        ' blank box becomes zero instead of null.
                        If ComplementoMaskedTextBox.Text.Trim <> String.Empty Then
                            .AddWithValue("@QTDMILHAGEMPREMIO", Convert.ToDecimal(ComplementoMaskedTextBox.Text.Trim))
                        Else
                            ' The literal 0 is an Integer, so the parameter is typed from Integer
                            ' here and from Decimal in the other branch.
                            .AddWithValue("@QTDMILHAGEMPREMIO", 0)
                        End If
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Motivo_do_Estorno '---------------------------------------------------------------------------> MOTIVO ESTORNO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODMOTIVOESTORNO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCMOTIVOESTORNO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.MVA '---------------------------------------------------------------------------> MVA
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODMVA", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCMVA", DescricaoTextBox.Text.Trim)
                        ' Neither MVA box is trimmed before parsing; Convert.ToDecimal still fails
                        ' on an empty box, which turns the whole call into False.
                        .AddWithValue("@PERESTADUAL", Convert.ToDecimal(ComplementoMaskedTextBox.Text))
                        .AddWithValue("@PERINTERESTADUAL", Convert.ToDecimal(AuxiliarTextBox.Text))

                        ' MVA adds the store code but no @DTAULTALTERACAO, so its command text
                        ' must not expect that parameter.
                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                    End With

                Case Tb_Auxiliares.Ocorrencias_de_Estoque '---------------------------------------------------------------------------> OCORRENCIAS DE ESTOQUE
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODOCORRENCIAESTOQUE", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCOCORRENCIAESTOQUE", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@TIPOCORRENCIAESTOQUE", ComplementoMaskedTextBox.Text.Trim)
                        ' IIf returns Object, so the value is either the trimmed text or
                        ' DBNull.Value; a blank psycho flag is stored as null instead of an empty
                        ' string.
                        .AddWithValue("@FLAGPSICO", IIf(Trim(AuxiliarTextBox.Text) <> String.Empty, Trim(AuxiliarTextBox.Text), DBNull.Value))
                        ' Same pattern for the operation flag, which is the only use of
                        ' FlagOperacaoTextBox in this function.
                        .AddWithValue("@FLAGOPERACAO", IIf(Trim(FlagOperacaoTextBox.Text) <> String.Empty, Trim(FlagOperacaoTextBox.Text), DBNull.Value))

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.PBM '---------------------------------------------------------------------------> PBM
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODPBM", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCPBM", DescricaoTextBox.Text.Trim)
                        .AddWithValue("@STATUSPBM", ComplementoMaskedTextBox.Text.Trim)

                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Setor_de_Clientes '---------------------------------------------------------------------------> SETOR
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODSETOR", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCSETOR", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Situacao_Tributaria '---------------------------------------------------------------------------> SITUACAO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODSITUACAO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCSITUACAO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Tipo_de_Documento '---------------------------------------------------------------------------> TIPO DOCUMENTO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODTIPODOCUMENTO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCTIPODOCUMENTO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Tipo_de_Livro '---------------------------------------------------------------------------> TIPO LIVRO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODTIPOLIVRO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCTIPOLIVRO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Tipo_de_Receituario '---------------------------------------------------------------------------> RECEITUÁRIO 
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODRECEITUARIO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCRECEITUARIO", DescricaoTextBox.Text.Trim)
                        ' This table sends the store code together with the code and description.
                        .AddWithValue("@CODLOJA", drEmpresa.Item("COD_LOJA"))
                        ' Only this table records the user, taken from
                        ' Almevik.ProPublicas.sUser.
                        .AddWithValue("@CODUSUARIOSISTEMA", Almevik.ProPublicas.sUser)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Tipos_de_Produtos '---------------------------------------------------------------------------> TIPO PRODUTO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODTIPOPRODUTO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCTIPOPRODUTO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Tipos_de_Clientes '---------------------------------------------------------------------------> TIPO CLIENTE
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODTIPOCLIENTE", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCTIPOCLIENTE", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Tipos_de_Fornecedor '---------------------------------------------------------------------------> TIPO FABRICANTE
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODTIPOFABRICANTE", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCTIPOFABRICANTE", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Tributos '---------------------------------------------------------------------------> TRIBUTACAO
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODTRIBUTACAO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCTRIBUTACAO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Unidade_de_Produto '---------------------------------------------------------------------------> UNIDADE
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODUNIDADE", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCUNIDADE", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                Case Tb_Auxiliares.Unidades_da_Federacao '---------------------------------------------------------------------------> UF
                    With _oComando.Parameters
                        .Clear()

                        ' For states the code box holds the state abbreviation itself, sent as
                        ' @UF.
                        .AddWithValue("@UF", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCUF", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

                ' Follows the common pattern of code, description and last-change value with no
                ' store code.
                Case Tb_Auxiliares.Via_Aplicacao_Injetaveis
                    With _oComando.Parameters
                        .Clear()

                        .AddWithValue("@CODVIAAPLICACAO", CodigoTextBox.Text.Trim)
                        .AddWithValue("@DSCVIAAPLICACAO", DescricaoTextBox.Text.Trim)

                        .AddWithValue("@DTAULTALTERACAO", oDta.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False))
                    End With

            End Select

        Catch ex As Exception
            ' The exception message is shown with the form as owner; control then falls through to
            ' return False, so the caller decides whether to retry or cancel the save.
            MessageBox.Show(Me, ex.Message, "Erro ParametrosCadastra", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ParametrosCadastra = False
        End Try
    End Function
#End Region
#End Region

End Class
