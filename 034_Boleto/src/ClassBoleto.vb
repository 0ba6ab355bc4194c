Imports Auxiliares

''' <summary>
''' The slips of the collection screen (011 FormGerar, F3): one slip per chosen title, issued through
''' the cloud service (ClassCloud.GeraBoleto) on the chosen account, with the store as beneficiary
''' and the customer as payer; the PDF is saved under BOLETO in the working folder.
''' </summary>
Public Class ClassBoleto

    ''' <summary>A chosen title: number, issue date (yyyyMMdd HH:mm:ss), due date (yyyyMMdd) and amount.</summary>
    Public Class DadosVerifica
        Public sNroTit As String
        Public sDtTit As String
        Public sDtaVencimento As String
        Public dValor As Decimal
    End Class

    ''' <summary>The account the slip is issued on, the service's address and token, and the document number (sSeqFis).</summary>
    Public Class DadosBoleto
        Public sBanco As String
        Public sAgencia As String
        Public sConta As String
        Public sCarteira As String
        Public sEndereco As String
        Public sToken As String
        Public sSeqFis As String
    End Class

    ''' <summary>
    ''' Checks the account, the customer (drCliente) and, for a numeric bank code, the store, and
    ''' issues the slip of the title. With sResp empty the user is asked first ("N" when declined).
    ''' sNomArq and sPathPDF get the PDF's name and path. True once the service issued it.
    ''' </summary>
    Public Function VerificaBoleto(ByVal oTela As IWin32Window, ByVal sNroTit As String, ByVal sDtTit As String, ByVal dValor As Decimal,
                                   ByVal sDtaVencimento As String, ByRef sResp As String, ByVal oDados As DadosBoleto, ByVal drCliente As DataRow,
                                   ByRef sNomArq As String, ByRef sPathPDF As String) As Boolean
        Dim oBoleto As New ClassCloud.Boleto
        Dim oRetorno As New ClassCloud.DadosBoleto
        Dim strSite As New ClassCloud.Site
        Dim drEmpresa As DataRow = Publicas.drEmpresa
        Dim bBanco As Boolean = Publicas.objAUX.TestNumeroInt(oDados.sBanco) AndAlso oDados.sBanco.Length < 5
        Dim aConta() As String = If(bBanco, {oDados.sBanco, oDados.sAgencia, oDados.sConta, oDados.sCarteira, oDados.sEndereco, oDados.sToken, oDados.sSeqFis},
                                            {oDados.sBanco, oDados.sEndereco, oDados.sToken, oDados.sSeqFis})

        If aConta.Any(Function(s) ("" & s).Trim = String.Empty) Then
            MessageBox.Show(oTela, "Para Geração de Boleto Verifique as Configurações!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        If sResp = String.Empty Then
            sResp = "S"
            If MessageBox.Show(oTela, "Gerar Boleto ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                sResp = "N"
                Return False
            End If
        End If

        If drCliente Is Nothing OrElse {"NOME_FANTASIA", "CNPJ_CPF", "UF", "NRO_CEP", "NOME_LOGRADOURO", "NRO_IMOVEL", "BAIRRO", "MUNICIPIO"}.Any(Function(s) drCliente.Item(s).ToString = String.Empty) Then
            MessageBox.Show(oTela, "Dados do Cliente Incompleto Para Geração de Boleto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        If bBanco AndAlso {"DSC_FANTASIA", "NRO_CNPJ", "UF", "NRO_CEP", "DSC_ENDERECO", "NRO_IMOVEL", "DSC_BAIRRO", "DSC_MUNICIPIO"}.Any(Function(s) drEmpresa.Item(s).ToString = String.Empty) Then
            MessageBox.Show(oTela, "Dados da Loja Incompleto Para Geração de Boleto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        oBoleto.dvalor = dValor
        oBoleto.sDocumento = oDados.sSeqFis
        oBoleto.sNumero = oDados.sSeqFis
        If Publicas.objAUX.TestNumeroInt(oBoleto.sDocumento) Then oBoleto.iSequencial = Convert.ToInt32(oBoleto.sDocumento)
        oBoleto.sEmissao = sDtTit.Substring(0, 8)
        oBoleto.sVencimento = sDtaVencimento
        oBoleto.sTitulo = "FAT"
        oBoleto.strConta.sBanco = oDados.sBanco
        oBoleto.strConta.sAgencia = oDados.sAgencia
        oBoleto.strConta.sNumero = oDados.sConta
        oBoleto.strConta.sCarteira = oDados.sCarteira

        oBoleto.strBenificiario.sNome = drEmpresa.Item("DSC_FANTASIA").ToString
        oBoleto.strBenificiario.scprf = drEmpresa.Item("NRO_CNPJ").ToString
        oBoleto.strBenificiario.strEndereco = Endereco(drEmpresa, "UF", "NRO_CEP", "DSC_ENDERECO", "NRO_IMOVEL", "DSC_BAIRRO", "DSC_MUNICIPIO", "DSC_COMPLEMENTO")
        oBoleto.strPagador.sNome = drCliente.Item("NOME_FANTASIA").ToString
        oBoleto.strPagador.scprf = drCliente.Item("CNPJ_CPF").ToString
        oBoleto.strPagador.strEndereco = Endereco(drCliente, "UF", "NRO_CEP", "NOME_LOGRADOURO", "NRO_IMOVEL", "BAIRRO", "MUNICIPIO", "COMPLEMENTO")

        strSite.sUrl = oDados.sEndereco & "/api/v1/boletos"
        strSite.sTokenConta = oDados.sToken

        sNomArq = sNroTit & ".PDF"
        sPathPDF = IO.Path.Combine(CurDir(), "BOLETO", sNomArq)

        If ClassCloud.GeraBoleto(oBoleto, oRetorno, strSite, sPathPDF, False) Then Return True
        If oBoleto.sErro <> String.Empty Then MessageBox.Show(oTela, oBoleto.sErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

    ''' <summary>The address in the row's columns: state, CEP, street, number, district, town and complement.</summary>
    Private Shared Function Endereco(ByVal dr As DataRow, ParamArray aColunas() As String) As ClassCloud.Endereco
        Dim a() As String = aColunas.Select(Function(s) dr.Item(s).ToString).ToArray
        Return New ClassCloud.Endereco With {.suf = a(0), .scep = a(1), .slogradouro = a(2), .snumero = a(3), .sbairro = a(4), .slocalidade = a(5), .scomplemento = a(6)}
    End Function

End Class
