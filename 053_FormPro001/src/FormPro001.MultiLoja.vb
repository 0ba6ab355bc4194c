' Works out which product fields on the form differ from the stored row, and provides lookup
' helpers for the product form's multi-store handling. VerMultiLoja compares the values in the
' form's controls with the stored row _drPesquisa. For each field it records "S" for changed or
' "N" for unchanged in a Dados_Alterado passed in by the caller. VerLote uses the shared _oComando
' and _oAdo to ask whether a product has lot records in a store. VerificaRemoto reads settings
' from online.ini in the current directory to decide whether to run PesquisaRemota on the code in
' CodigoTextBox, and VerSelecaoBasica reports whether any basic filter in _oSele is filled.
' VerMultiLoja needs _drPesquisa to hold the product's row already; when it is Nothing, every flag
' stays as the caller passed it.
Imports Conexao
Imports Conexao.ADOSeven
Imports ZenreRa
Imports FormFabricante.FormFabricante
Imports Almevik
Imports Almevik.CommandProduto
Imports Auxiliares
Imports System.ServiceModel
Imports Almevik.StringConexao
Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stored numbers are formatted with objAUX.FormatDec to the decimal places each control uses,
    ''' then compared as plain text, so a field counts as unchanged only when its text matches
    ''' exactly. Some flags are only ever set to "S" here: sPORCENTO_DESCONTO when a stored
    ''' percentage exists, and sFLAG_KIT. Their "N" can only come from the value the caller passed
    ''' in.
    ''' </summary>
    Private Sub VerMultiLoja(ByRef strAlterado As Dados_Alterado)
        ' Working "S"/"N" values taken from the controls, later compared with the stored flags.
        Dim strImprimeEtiquetaAlterado As String = String.Empty
        Dim strFlgControleAlterado As String = String.Empty
        Dim strValorDescontoAlterado As String = String.Empty
        Dim strFlgKitAlterado As String = String.Empty
        Try
            With _drPesquisa
                If Not _drPesquisa Is Nothing Then
                    ' The price block is handled as one unit. If any of cost, package quantity,
                    ' margin (4 decimals) or sale price differs, all four flags become "S".
                    ' Otherwise all four become "N", together with sPER_CONVERSOR, which the
                    ' changed branch leaves untouched.
                    If PrecocompraTextBox.Text <> objAUX.FormatDec(.Item("VALOR_COMPRA").ToString,
                                                                   iCasasVlr,
                                                                   True) OrElse
                        EmbalagemTextBox.Text <> objAUX.FormatDec(.Item("QTA_EMBALAGEM").ToString,
                                                                  iCasasQtd,
                                                                  True) OrElse
                        MargemTextBox.Text <> objAUX.FormatDec(.Item("PER_MARGEM").ToString,
                                                               4,
                                                               True) OrElse
                        PrecoVendaTextBox.Text <> objAUX.FormatDec(.Item("VALOR_VENDA").ToString,
                                                                   iCasasVlr,
                                                                   True) Then
                        strAlterado.sVALOR_COMPRA = "S"
                        strAlterado.sQTA_EMBALAGEM = "S"
                        strAlterado.sPER_MARGEM = "S"
                        strAlterado.sVALOR_VENDA = "S"
                    Else
                        strAlterado.sVALOR_COMPRA = "N"
                        strAlterado.sQTA_EMBALAGEM = "N"
                        strAlterado.sPER_CONVERSOR = "N"
                        strAlterado.sPER_MARGEM = "N"
                        strAlterado.sVALOR_VENDA = "N"
                    End If

                    'desconto percentual
                    If Not .Item("PORCENTO_DESCONTO") Is DBNull.Value Then
                        ' A stored percentage of zero or more is compared at 2 decimals, and only
                        ' a difference sets "S". An equal value, or a stored negative one, leaves
                        ' the flag as it came in.
                        If .Item("PORCENTO_DESCONTO") >= 0 Then
                            'o produto está com oferta
                            If DescontoTextBox.Text <> objAUX.FormatDec(.Item("PORCENTO_DESCONTO").ToString,
                                                                        2,
                                                                        True) Then
                                strAlterado.sPORCENTO_DESCONTO = "S"
                            End If
                        End If
                    Else
                        ' With no stored percentage, any text other than "0,00" in the field
                        ' counts as a new discount.
                        If Trim(DescontoTextBox.Text) <> "0,00" Then
                            strAlterado.sPORCENTO_DESCONTO = "S"
                        Else
                            strAlterado.sPORCENTO_DESCONTO = "N"
                        End If
                    End If

                    ' Expected text for the value discount: the stored column is formatted, then
                    ' passed through FormatVal.Valor with 5 and iCasasVlr before it is compared
                    ' with ValorDescontoTextBox.
                    strValorDescontoAlterado = objAUX.FormatDec(.Item("VALOR_DESCONTO_1").ToString,
                                                                iCasasVlr,
                                                                True)
                    FormatVal.Valor(Nothing,
                                    strValorDescontoAlterado,
                                    5,
                                    iCasasVlr)

                    'desconto de venda
                    If .Item("VALOR_DESCONTO_1") Is DBNull.Value AndAlso
                        Trim(ValorDescontoTextBox.Text) <> "0,00" Then
                        strAlterado.sVALOR_DESCONTO_1 = "S"
                    ' A stored discount of exactly zero is never compared with the field. For
                    ' example, stored 0 with "3,00" typed fails both conditions and gives "N".
                    ElseIf .Item("VALOR_DESCONTO_1") > 0 AndAlso
                        ValorDescontoTextBox.Text <> strValorDescontoAlterado Then
                        'o produto está com oferta
                        strAlterado.sVALOR_DESCONTO_1 = "S"
                    Else
                        strAlterado.sVALOR_DESCONTO_1 = "N"
                    End If

                    'validade
                    If .Item("DTA_VALIDADE") IsNot DBNull.Value Then
                        ' The stored date is formatted with _oData.DToC so it can be compared with
                        ' the masked date text.
                        If ValidoTEditData.Text <> _oData.DToC(CDate(.Item("DTA_VALIDADE"))) Then
                            strAlterado.sDTA_VALIDADE = "S"
                        Else
                            strAlterado.sDTA_VALIDADE = "N"
                        End If
                    Else
                        ' With no stored date, the mask's slashes are removed and the rest
                        ' trimmed, so a blank masked field counts as unchanged.
                        If Trim(ValidoTEditData.Text.Replace("/", "")) <> "" Then
                            strAlterado.sDTA_VALIDADE = "S"
                        Else
                            strAlterado.sDTA_VALIDADE = "N"
                        End If
                    End If

                    'verifica se alterado o desconto maximo
                    If MaximoTextBox.Text <> objAUX.FormatDec(.Item("DESCONTO_MAXIMO").ToString,
                                                              2,
                                                              True) Then
                        strAlterado.sDESCONTO_MAXIMO = "S"
                    Else
                        strAlterado.sDESCONTO_MAXIMO = "N"
                    End If

                    'verifica se alterado a flag de maximo
                    If MaxSimNaoLabel.Text <> .Item("FLAG_MAXIMO").ToString Then
                        strAlterado.sFLAG_MAXIMO = "S"
                    Else
                        strAlterado.sFLAG_MAXIMO = "N"
                    End If

                    'verifica se alterado o endereco
                    If Trim(EnderecoComboBox.Text) <> Trim(GetNomeTab(.Item("COD_ENDERECO_PRODUTO").ToString,
                                                                      "ENDERECO",
                                                                      "").ToString) Then
                        ' The combo shows a name, so the stored code is first turned into text
                        ' through GetNomeTab with "ENDERECO". Both sides are trimmed before
                        ' comparing.
                        strAlterado.sCOD_ENDERECO_PRODUTO = "S"
                    Else
                        strAlterado.sCOD_ENDERECO_PRODUTO = "N"
                    End If


                    'verifica se alterado a flag endereco
                    If EndSimNaoLabel.Text <> .Item("FLAG_ENDERECO").ToString Then
                        strAlterado.sFLAG_ENDERECO = "S"
                    Else
                        strAlterado.sFLAG_ENDERECO = "N"
                    End If

                    'verifica a flag de controle
                    If ControleCheckBox.Checked Then
                        strFlgControleAlterado = "S"
                    Else
                        strFlgControleAlterado = "N"
                    End If
                    ' flag_controle is compared as text, so a NULL column gives empty text, which
                    ' differs from both "S" and "N" and marks the flag as changed.
                    If .Item("flag_controle").ToString <> strFlgControleAlterado Then
                        strAlterado.sFLAG_CONTROLE = "S"
                    Else
                        strAlterado.sFLAG_CONTROLE = "N"
                    End If

                    'verifica se alterado o minimo
                    If MinimoTextBox.Text <> objAUX.FormatDec(.Item("QTA_ESTOQUE_MINIMO").ToString,
                                                              4,
                                                              True) Then
                        strAlterado.sQTA_ESTOQUE_MINIMO = "S"
                    Else
                        strAlterado.sQTA_ESTOQUE_MINIMO = "N"
                    End If

                    'verifica se alterado a demanda informada
                    If DinformadaTextBox.Text <> objAUX.FormatDec(.Item("QTA_DEMANDA_INFORMADA").ToString,
                                                                  4,
                                                                  True) Then
                        strAlterado.sQTA_DEMANDA_INFORMADA = "S"
                    Else
                        strAlterado.sQTA_DEMANDA_INFORMADA = "N"
                    End If

                    'verifica se a etiqueta foi alterada
                    If EtiquetaComboBox.SelectedIndex = 1 Then
                        ' Combo index 1 means no label printing ("N"). Any other index, including
                        ' -1 for no selection, means "S".
                        strImprimeEtiquetaAlterado = "N"
                    Else
                        strImprimeEtiquetaAlterado = "S"
                    End If
                    If Not .Item("FLAG_ETIQUETA") Is DBNull.Value Then
                        'já existe flag etiqueta no cadastro do produto
                        If .Item("FLAG_ETIQUETA").ToString <> strImprimeEtiquetaAlterado Then
                            strAlterado.sFLAG_ETIQUETA = "S"
                        Else
                            strAlterado.sFLAG_ETIQUETA = "N"
                        End If
                    Else
                        'não existe flag etiqueta cadastrada
                        If strImprimeEtiquetaAlterado <> "N" Then
                            ' Without a stored flag, "N" is taken as the default, so only choosing
                            ' to print counts as a change.
                            strAlterado.sFLAG_ETIQUETA = "S"
                        Else
                            strAlterado.sFLAG_ETIQUETA = "N"
                        End If
                    End If

                    'verifica se a margem foi alterada
                    If MargemCheckBox.Checked Then
                        strAlterado.sFLG_MARGEM = "S"
                    Else
                        strAlterado.sFLG_MARGEM = "N"
                    End If
                    ' sFLG_MARGEM first holds the checkbox state and is then turned into a change
                    ' flag. With a NULL stored value the result is always "S": checked keeps "S",
                    ' and unchecked is forced to "S".
                    If .Item("FLG_MARGEM") Is DBNull.Value Then
                        If strAlterado.sFLG_MARGEM = "N" Then
                            'se está mandando flag de margem como não e a flag no lojas_produtos como margem o produto não esta marcado
                            strAlterado.sFLG_MARGEM = "S"
                        End If
                    Else
                        ' existe flag margem cadastrada
                        If .Item("FLG_MARGEM").ToString = strAlterado.sFLG_MARGEM Then
                            ' A stored flag equal to the checkbox state, for example "S" and
                            ' checked, means unchanged.
                            strAlterado.sFLG_MARGEM = "N"
                        Else
                            strAlterado.sFLG_MARGEM = "S"
                        End If
                    End If


                    'verifica se a flag kit foi alterada
                    If KitCheckBox.Checked Then
                        strFlgKitAlterado = "S"
                    Else
                        strFlgKitAlterado = "N"
                    End If
                    ' As with flag_controle, a NULL FLAG_KIT compares as empty text and always
                    ' sets "S".
                    If .Item("FLAG_KIT").ToString <> strFlgKitAlterado Then
                        strAlterado.sFLAG_KIT = "S"
                    End If

                    'preco de venda
                    If objAUX.FormatDec(_drPesquisa.Item("VALOR_VENDA").ToString,
                                        iCasasVlr,
                                        True) <> PrecoVendaTextBox.Text Then
                        ' sDTA_ALTERACAO_VENDA follows the sale price alone. sVALOR_VENDA, by
                        ' contrast, turns "S" when any field of the price block changes.
                        strAlterado.sDTA_ALTERACAO_VENDA = "S"
                    Else
                        strAlterado.sDTA_ALTERACAO_VENDA = "N"
                    End If
                End If

            End With


        Catch ex As Exception
            ' Any failure is rethrown as a new Exception whose message begins with the method
            ' name, so the caller must handle it.
            Throw New Exception("Erro VerMultiLoja" + vbNewLine + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the first row returned by the Verifica_Lote query has LOTE greater
    ''' than zero. No rows, a failed read or any exception give False; an exception also shows an
    ''' error box first.
    ''' </summary>
    Private Function VerLote(ByVal sCodProd As String,
                             ByVal sCodLoja As String) As Boolean
        Dim _oDt As New DataTable
        Try
            ' Set first so that a failed GenericReadSql, which skips the inner branch, still
            ' returns False.
            VerLote = False
            _oComando.CommandText = CommandProduto.Verifica_Lote()
            With _oComando.Parameters
                ' _oComando is shared by the form, so earlier parameters are cleared before this
                ' query's two are added.
                .Clear()
                .AddWithValue("@CODPRODUTO", sCodProd)
                .AddWithValue("@CODLOJA", sCodLoja)
            End With

            If _oAdo.GenericReadSql(_oDt,
                                    _oComando,
                                    "lOTE") Then
                If _oDt.Rows.Count > 0 Then
                    ' Only the first row is read, and its LOTE value is compared late-bound with
                    ' zero.
                    VerLote = _oDt.Rows(0).Item("LOTE") > 0
                Else
                    VerLote = False
                End If
            End If

        Catch ex As Exception
            VerLote = False
            MessageBox.Show(Me, ex.Message, "Erro VerLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Remote search always needs Cadastro/Pesquisa to be "S". When bCadastro is True, the code
    ''' must also be a valid EAN. Otherwise Fiscal/Ean Valido "S" requires a valid EAN, "N" skips
    ''' the check, and any other value blocks the search. Example: not cadastro, Ean Valido "N" and
    ''' an invalid code lead to a remote search.
    ''' </summary>
    Private Sub VerificaRemoto(ByVal bCadastro As Boolean)
        Dim strRemoto As String = String.Empty
        Dim strValEan As String = String.Empty
        Try
            strRemoto = "S"
            ' strRemoto is preset to "S" and reset to "S" when the read leaves it empty, so a
            ' missing key enables remote search.
            objINI.VarInis("Cadastro",
                           "Pesquisa",
                           strRemoto,
                           CurDir() + "\online.ini", "R")
            If strRemoto = String.Empty Then
                strRemoto = "S"
            End If

            strValEan = "S"
            ' Ean Valido is preloaded with "S" and accessed with mode "RW". Unlike Pesquisa it is
            ' compared case-sensitively, so only upper-case "S" or "N" are recognised.
            objINI.VarIni("Fiscal",
                           "Ean Valido",
                           strValEan,
                           CurDir() + "\Online.ini",
                           "RW")

            Dim bPesquisaRemota = strRemoto.ToUpper = "S"
            ' ValidaEAN runs on every call, even when remote search is off.
            Dim bValEan = ValidaEAN(CodigoTextBox.Text)


            If bPesquisaRemota Then
                If bCadastro Then
                    bPesquisaRemota = bValEan
                Else
                    bPesquisaRemota = If(strValEan =
                    "S",
                    bValEan,
                    False)

                    ' "N" means the EAN check is waived, so the search goes ahead whatever
                    ' ValidaEAN returned.
                    If Not bPesquisaRemota AndAlso strValEan = "N" Then
                        bPesquisaRemota = True
                    End If
                End If

                If bPesquisaRemota Then
                    PesquisaRemota(CodigoTextBox.Text)
                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown with the method name added before the message.
            Throw New Exception("VerificaRemoto" + vbNewLine + ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True as soon as any one of the ten filter fields of _oSele is neither Nothing nor
    ''' empty, checked in the order below. A field holding only spaces counts as filled. Returns
    ''' False when all ten are empty, or on any exception.
    ''' </summary>
    Private Function VerSelecaoBasica() As Boolean
        Try
            VerSelecaoBasica =
                False
            With _oSele
                If Not .sAtributo1 Is Nothing AndAlso .sAtributo1 <> String.Empty Then
                    Return True
                End If

                If Not .sAtributo2 Is Nothing AndAlso .sAtributo2 <> String.Empty Then
                    Return True
                End If

                If Not .sClassificacao Is Nothing AndAlso .sClassificacao <> String.Empty Then
                    Return True
                End If

                If Not .sDescricaoate Is Nothing AndAlso .sDescricaoate <> String.Empty Then
                    Return True
                End If

                If Not .sDescricaode Is Nothing AndAlso .sDescricaode <> String.Empty Then
                    Return True
                End If

                If Not .sFabricante Is Nothing AndAlso .sFabricante <> String.Empty Then
                    Return True
                End If

                If Not .sGrupo Is Nothing AndAlso .sGrupo <> String.Empty Then
                    Return True
                End If

                If Not .sKit Is Nothing AndAlso .sKit <> String.Empty Then
                    Return True
                End If

                If Not .sLinha Is Nothing AndAlso .sLinha <> String.Empty Then
                    Return True
                End If

                If Not .sTipo Is Nothing AndAlso .sTipo <> String.Empty Then
                    Return True
                End If

            End With
        Catch ex As Exception
            VerSelecaoBasica = False
        End Try
    End Function
End Class
