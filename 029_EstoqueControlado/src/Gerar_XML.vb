' Builds the controlled-medicine files for the ANVISA SNGPC service and talks to its web service,
' driven from a WinForms screen through Main. Main loads the pharmacist and store rows, then, by
' _opcao, queries the last sent file, validates credentials, or generates an inventory or movement
' XML from database rows. Generation concatenates the XML text, writes it under the SNGPC folder,
' checks the collected MS-code warnings and, on confirmation, runs Transmissao, which zips,
' Base64-encodes, hashes and sends the file. Each send and each later query result is kept in
' enviados.json. Most steps hand data to the next through class fields, so the calls must happen
' in that order.
Imports Conexao
Imports Auxiliares
Imports System.IO
Imports Almevik
Imports System.Text
Imports System.Data.SqlClient
Imports System.Security.Cryptography
''' <summary>
''' Holds all state for one run in instance fields. The caller sets the dates and _opcao, then calls
''' Main. The path, zip, Base64 and hash fields are filled step by step by the generation and
''' transmission methods, and each following step reads them.
''' </summary>
Public Class Gerar_XML
    ''' <summary>
    ''' Both dates are expected as yyyyMMdd text. The XML headers cut them with Mid at positions
    ''' 1-4, 5-6 and 7-8, the SQL filters append times of day to them, and they form the file name
    ''' that Envio later splits on '_'.
    ''' </summary>
    Public _sDataInicio As String
    Public _sDataFim As String
    ''' <summary>
    ''' Selects what Main does: 'C' queries the last send, 'I' builds the inventory, 'U' validates
    ''' the credentials, and any other non-empty value builds the movement file. An empty value is
    ''' rejected by Main.
    ''' </summary>
    Public _opcao As String

    ''' <summary>
    ''' Owner window for the dialogs; FormMsg also takes its width from it.
    ''' </summary>
    Private wTela As Form = Nothing
    ''' <summary>
    ''' Filled by VerificarProdutosMS while the XML is built, with one entry per EAN.
    ''' ExibirWarningCodMS reads it before transmission.
    ''' </summary>
    Private oProdutosMSWarning As List(Of ProdutosMS)

    ''' <summary>
    ''' Most query methods create a new command here. PsqMovimentacoes and VerificaSemInfo reuse the
    ''' existing one and only set its connection and text.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Shared buffer: the generation methods append the finished XML text to it, and CalcularMD5
    ''' rebuilds it to collect the hex digits of the hash.
    ''' </summary>
    Private _sbDados As New StringBuilder

    Private oWrite As StreamWriter = Nothing
    ''' <summary>
    ''' Stream slot used by ConvertBase64 and CalcularMD5; each of them opens its own file through
    ''' it and closes it again.
    ''' </summary>
    Private _fs As FileStream

    ''' <summary>
    ''' Waiting alert opened by Main and closed through FechaShowAndNull inside the generation and
    ''' query methods, and again in Main's Finally.
    ''' </summary>
    Private _oShowAlert As FrmShowAlert

    ''' <summary>
    ''' Row 0 of _dtFarmaceutico supplies EMAIL, PWD_SNGPC and NRO_CGCPF for the web service and the
    ''' XML header. Row 0 of _dtLoja supplies the store's NRO_CNPJ.
    ''' </summary>
    Private _dtFarmaceutico As DataTable
    Private _dtLoja As DataTable

    Private _oData As New Data
    ''' <summary>
    ''' Store code read from ProPublicas when the object is created; it is used by the pharmacist,
    ''' store and occurrence lookups.
    ''' </summary>
    Private _sLoja As String = ProPublicas.sCodLoja

    Private _sLinha As String = New String("")
    ''' <summary>
    ''' Starts as the SNGPC folder and becomes the full XML path once a generation method combines
    ''' the file name into it.
    ''' </summary>
    Private _sCaminho As String = New String("")
    ''' <summary>
    ''' _ArqZip, _Arq64 and _sHash carry the zip path, its Base64 text and its MD5 hex from one
    ''' Transmissao step to the next.
    ''' </summary>
    Private _ArqZip As String = New String("")
    Private _Arq64 As String = New String("")
    Private _sHash As String = New String("")

    ''' <summary>
    ''' Set by IncluirInsumos to the '&lt;insumos&gt;...&lt;/insumos&gt;' fragment that is pasted
    ''' into the body.
    ''' </summary>
    Private _sInsumo As String = New String("")
    Private _sData As String = New String("")
    ''' <summary>
    ''' Entrada, Saida and Outros append counts to this field as 'Label : n;'. GerarXMLSNGPC later
    ''' reads pieces 1 to 3 back for the confirmation box.
    ''' </summary>
    Private _sMsg As String = New String("")

    Private sPathSNGPC As String = New String("")
    Private sFileJSON As String = New String("")

    ''' <summary>
    ''' Set True once an XML file has been written, then kept True only if the MS-code warning is
    ''' accepted.
    ''' </summary>
    Private _bGerar As Boolean
    Private _bEnvio As Boolean


    Public Sub New(pwTela As Form)
        Me.wTela = pwTela

        ' The SNGPC folder is resolved against the current directory at construction time, and
        ' created if missing. The XML, the zip, the .retorno reply and the enviados.json history
        ' all live there.
        sPathSNGPC = Path.Combine(CurDir(), "SNGPC")
        If Not Directory.Exists(sPathSNGPC) Then Directory.CreateDirectory(sPathSNGPC)
        _sCaminho = sPathSNGPC
        sFileJSON = Path.Combine(sPathSNGPC, "enviados.json")
    End Sub

    Private Function AnvisaFormatarRetorno(ByVal sMensagem As String) As String

        Dim oReturn As String = Nothing
        ' Pegar mensagem
        ' Retirar @ Inicial
        If sMensagem <> String.Empty Then
            ' Only a leading '@' is dropped, so the output does not start with a separator line.
            ' The outer check keeps Substring from running on an empty string.
            If sMensagem.Substring(0, 1) = "@" Then sMensagem = sMensagem.Substring(1)
        End If

        ' Substituir "@" por QUebra de linha
        oReturn = (sMensagem & "").Replace("@", vbNewLine & "-".PadRight(15, "-"c) & vbNewLine)

        Return oReturn
    End Function

    ''' <summary>
    ''' Ajusta a mensagem da Anvisa trocando as quebras de linha por "@"; retorna nulo se a mensagem estiver vazia
    ''' </summary>
    Private Function AnvisaMensagem(ByVal sMensagem As String) As String
        Dim oReturn As String = Nothing
        ' Order matters here: CR becomes '@' and LF is then removed, so a CRLF pair yields one '@'
        ' and a lone LF yields none. Example: 'A<br>B' + CRLF + 'C[NOVA_LINHA]D' becomes
        ' 'A@B@C@D'.
        If sMensagem <> String.Empty Then oReturn = sMensagem.Replace("<br>", "@").Replace(vbCr, "@").Replace(vbLf, "").Replace("[NOVA_LINHA]", "@")


        Return oReturn
    End Function

    ''' <summary>
    ''' Computes the MD5 of the file at arqzip (Transmissao passes the zip) and stores it in _sHash
    ''' as uppercase hex. Returns True when a hash string was produced. It replaces the shared
    ''' _sbDados, so XML text left there is discarded. I/O errors are rethrown with the method name
    ''' prefixed, like most steps here.
    ''' </summary>
    Protected Function CalcularMD5(ByRef arqzip As String) As Boolean
        Dim bOK As Boolean

        Dim md5Hasher As New MD5CryptoServiceProvider

        Try
            bOK = False
            _sbDados = New StringBuilder
            _fs = Nothing

            _fs = New FileStream(arqzip, FileMode.Open)
            md5Hasher.ComputeHash(_fs)

            _fs.Close()

            ' Each of the 16 digest bytes becomes two hex digits through X2, giving 32 characters.
            ' X2 keeps the leading zero, so byte 10 becomes '0A', not 'A'.
            For iCont As Integer = 0 To md5Hasher.Hash.Length - 1
                _sbDados.Append(Convert.ToString(md5Hasher.Hash(iCont).ToString("X2")))
            Next
            _sHash = _sbDados.ToString

            If String.IsNullOrEmpty(_sHash) = False Then bOK = True

        Catch ex As Exception
            Throw New Exception("CalcularMD5 -" & vbNewLine & ex.Message)
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' Zips the XML at sCaminho into the SNGPC folder, records the zip path in _ArqZip and deletes
    ''' the XML, so after success the generated file survives only inside the zip. Returns True once
    ''' _ArqZip is set; failures are rethrown with the method name.
    ''' </summary>
    Protected Function Compactar(ByVal sCaminho As String) As Boolean
        Dim bOK As Boolean
        Dim zip As New Ionic.Zip.ZipFile
        Dim ArqZip As String = String.Empty
        Dim sPath As String = String.Empty
        Try
            bOK = False
            ' The zip keeps the XML's base name, so SNGPC_MV_<start>_<end>.xml becomes
            ' SNGPC_MV_<start>_<end>.zip. An older zip with that name is deleted first, so the
            ' archive is built from scratch.
            ArqZip = Path.Combine(sPathSNGPC, Path.GetFileNameWithoutExtension(sCaminho) & ".zip")

            ' Verificar se o Arquivo Já Existe, se sim Exclui
            If File.Exists(ArqZip) Then
                File.Delete(ArqZip)
            End If


            ' Compactar o Arquivo
            zip = New Ionic.Zip.ZipFile(ArqZip)
            ' An empty directory argument stores the file at the root of the archive, without the
            ' local folder path.
            zip.AddFile(sCaminho, "")
            zip.Save()
            If zip IsNot Nothing Then zip.Dispose()


            _ArqZip = ArqZip
            ' Caminho e Arquivo que foram Compactados
            If String.IsNullOrEmpty(_ArqZip) = False Then

                ' Apagar Arquivo Original
                If File.Exists(sCaminho) Then
                    ' The XML is removed only after Save has returned. If zipping throws, the
                    ' catch rethrows before this point and the XML stays on disk.
                    File.Delete(sCaminho)
                End If

                ' Retornar
                bOK = True
            End If

        Catch ex As Exception
            Throw New Exception("Compactar -" & vbNewLine & ex.Message)
        Finally
            If zip IsNot Nothing Then zip.Dispose()
        End Try

        Return bOK

    End Function

    ''' <summary>
    ''' Asks the web service about the most recent send recorded in enviados.json and shows the
    ''' answer in a FormMsg dialog. It loads the history and keeps only entries from the last 32
    ''' days. It then sends the newest hash with the pharmacist's e-mail, SNGPC password and the
    ''' store CNPJ, stores the returned validation message and status on that entry, and writes the
    ''' history back. Returns True only when the service answered.
    ''' </summary>
    Private Function ConsultarEnvio() As Boolean
        Dim bOk As Boolean
        Dim ws As New wsSNGPC.sngpc
        Dim lArquivos As List(Of clsEnvios)
        Dim oRetornoConsulta As clsRetornoConsultaAnvisa.transmissaoSNGPC

        Dim sMsgConsulta As String = New String("")
        Dim sRetornoAnvisa As String = New String("")
        bOk = False
        Try
            ' Solicitar o Ultimo Hash Enviado no Arquivo
            lArquivos = Nothing : sMsgConsulta = "Sem Dados/Hash para a Consulta !"

            ReadWriteEnviados("R", lArquivos)
            If lArquivos IsNot Nothing AndAlso lArquivos.Count > 0 Then
                ' Sorting newest first makes lArquivos(0) the last file sent, which is the only
                ' one queried.
                lArquivos = lArquivos.OrderByDescending(Function(x) x.DataEnvio).ToList

                ' Entries sent more than 32 days ago are dropped from the list. This same list is
                ' written back after a reply, so they also leave enviados.json then. If nothing
                ' remains, the 'Sem Dados/Hash' text is shown instead of calling the service.
                lArquivos.RemoveAll(Function(x) x.DataEnvio < Now.AddDays(-32))
            End If

            If lArquivos IsNot Nothing AndAlso lArquivos.Count > 0 Then
                ' Consultar a ANVISA
                sMsgConsulta = ws.ConsultaDadosArquivoSNGPC(_dtFarmaceutico.Rows(0)("EMAIL").ToString.Trim, _dtFarmaceutico.Rows(0)("PWD_SNGPC").ToString.Trim, _dtLoja.Rows(0)("NRO_CNPJ").ToString, lArquivos(0).Hash)

                ' Exibir o Retorno Formatado
                sRetornoAnvisa = "T".PadRight(3) & " "c & "Data Envio".PadRight(20) & " "c & "HASH".PadRight(40) & " " & "Data Inicial".PadRight(13) & " " & "Data Final".PadRight(13) & vbNewLine
                ' Second line of the table: type, send time, hash and period of the queried entry.
                ' Each is padded to the header widths (3, 20, 40, 13, 13) so the columns line up
                ' in the dialog.
                sRetornoAnvisa &= lArquivos(0).Tipo.PadRight(3) & " "c & objDATA.SToCT(lArquivos(0).DataEnvioStr).PadRight(20) & " "c & lArquivos(0).Hash.PadRight(40) & " " & objDATA.SToC(lArquivos(0).DataInicio).PadRight(13) & " " & objDATA.SToC(lArquivos(0).DataFim).PadRight(13) & vbNewLine
                sRetornoAnvisa &= vbNewLine


                ' An empty reply is treated as a communication failure, and the history is not
                ' rewritten in that case.
                If sMsgConsulta <> String.Empty Then
                    Dim oAuxJSon As New clsXMLJSonClass

                    oRetornoConsulta = New clsRetornoConsultaAnvisa.transmissaoSNGPC

                    ' The reply is XML mapped onto the transmissaoSNGPC class. When it cannot be
                    ' mapped or has no cabecalho, the else branch keeps the raw reply instead.
                    oRetornoConsulta = oAuxJSon.GerarXMLToClass01(Of clsRetornoConsultaAnvisa.transmissaoSNGPC)(sMsgConsulta)

                    If oRetornoConsulta IsNot Nothing AndAlso oRetornoConsulta.cabecalho IsNot Nothing Then
                        lArquivos(0).MensagemValidacao = AnvisaMensagem(oRetornoConsulta.cabecalho.MENSAGEMVALIDACAO)
                        ' 'V' when the service returned no validation message and 'I' when it
                        ' returned any. Envio sets 'S' or 'N' at send time, and this query
                        ' overwrites that flag.
                        lArquivos(0).Enviado = If(String.IsNullOrEmpty(lArquivos(0).MensagemValidacao), "V", "I")

                        sMsgConsulta = sRetornoAnvisa & AnvisaFormatarRetorno(lArquivos(0).MensagemValidacao)
                    Else
                        ' The raw reply is normalised to '@' separators and stored as the
                        ' validation message; Enviado is left unchanged.
                        sMsgConsulta = AnvisaMensagem(sMsgConsulta)

                        lArquivos(0).MensagemValidacao = sMsgConsulta
                    End If

                    ' Written back in both branches, so the updated entry and the 32-day pruning
                    ' are both persisted.
                    ReadWriteEnviados("W", lArquivos)
                    bOk = True

                Else
                    sMsgConsulta = "Erro de Comunicação com o WebService !"
                End If
            End If

            ' Any message set above is shown, including the no-data and communication-error texts.
            ' The waiting alert opened by Main is closed before the modal dialog opens.
            If sMsgConsulta <> String.Empty Then
                FechaShowAndNull(_oShowAlert)

                Dim oFRM As New FormMsg

                oFRM.Width = wTela.Width
                oFRM.rtMensagem.Text = sMsgConsulta
                oFRM.ShowDialog(wTela)
            End If
        Catch ex As Exception
            Throw New Exception("Erro ConsultarEnvio" & vbNewLine & ex.Message)
        End Try

        Return bOk
    End Function

    ''' <summary>
    ''' Reads the whole zip into memory and stores its Base64 text in _Arq64; Envio decodes it back
    ''' to bytes before sending. An empty path leaves _Arq64 as it was. The result is True whenever
    ''' _Arq64 is non-empty. A file larger than Int32.MaxValue bytes makes Convert.ToInt32 throw,
    ''' and that error is rethrown with the method name.
    ''' </summary>
    Protected Function ConvertBase64(ByRef arqzip) As Boolean
        Dim bOk As Boolean

        Try
            _fs = Nothing : bOk = False

            If String.IsNullOrEmpty(arqzip) = False Then
                _fs = New FileStream(arqzip, FileMode.Open, FileAccess.Read)

                Dim binreader As New BinaryReader(_fs)
                ' Pegar o Tamanho do Arquivo
                Dim tamanhoarquivo As Long = New FileInfo(arqzip).Length

                ' Ler o FileStream e colocar seu conteudo em uma Array do tipo Byte
                Dim mybytearray() As Byte = binreader.ReadBytes(Convert.ToInt32(tamanhoarquivo))

                ' The stream is closed here, before CalcularMD5 reopens the same zip.
                _fs.Close() : _fs.Dispose()
                binreader.Close()

                ' Transforma a Array de Bytes em Base64
                _Arq64 = Convert.ToBase64String(mybytearray)

            End If

            If String.IsNullOrEmpty(_Arq64) = False Then
                bOk = True
            End If

        Catch ex As Exception
            Throw New Exception("ConvertBase64 -" & vbNewLine & ex.Message)
        End Try
        Return bOk
    End Function

    ''' <summary>
    ''' Returns the responsible pharmacist for the current store. It reads all pharmacist rows,
    ''' keeps those whose DSC_LOJAS list names _sLoja, and lets the user pick one when several
    ''' match. An empty table comes back when nobody matches or the user picks nobody; Main then
    ''' reports that no pharmacist is selected.
    ''' </summary>
    Protected Function DadosFarmaceutico() As DataTable
        Dim dtReturn As DataTable
        Dim dtLoja As New DataTable
        Try
            dtReturn = New DataTable

            ' Pesquisar Farmaceutico
            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.ListaFarmaceutico(_sLoja)
            If _oAdo.GenericReadSql(dtLoja, _oComando, "Farmaceutico") = True AndAlso dtLoja.Rows.Count > 0 Then
                ' Habilitado Para mais de Farmaceutico
                dtReturn = dtLoja.Clone
                ' Clone copied only the columns, so ImportRow fills an empty table that has the
                ' same schema.
                For iCont As Integer = 0 To dtLoja.Rows.Count - 1
                    ' DSC_LOJAS is a ';'-separated list, and the loop runs once per ';', testing
                    ' pieces 1 to n. Example: '01;07;' has two separators, so it tests '01' and
                    ' '07'; a code is matched only when a ';' follows it.
                    For iCont2 As Integer = 0 To objSTR.Occurs(dtLoja.Rows(iCont)("DSC_LOJAS").ToString, ";") - 1
                        If objSTR.RetString(dtLoja.Rows(iCont)("DSC_LOJAS").ToString, ";", iCont2 + 1) = _sLoja Then
                            dtReturn.ImportRow(dtLoja.Rows(iCont))
                        End If
                    Next
                Next
                ' A single match is used directly. With several, PsqFarmaceutico narrows the table
                ' to the chosen row or empties it.
                If dtReturn.Rows.Count > 1 Then
                    dtReturn = PsqFarmaceutico(dtReturn)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("DadosFarmaceutico -" & vbNewLine & ex.Message)
        End Try
        Return dtReturn
    End Function

    ''' <summary>
    ''' Reads the current store's row; callers use NRO_CNPJ from row 0. Returns a new empty table
    ''' when the query fails or finds nothing.
    ''' </summary>
    Protected Function DadosLoja() As DataTable
        Dim dtReturn As DataTable
        Dim dtLoja As New DataTable
        Try
            dtReturn = New DataTable

            ' pesquisar o CNPJ da Loja
            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.PsqLoja(_sLoja)
            If _oAdo.GenericReadSql(dtLoja, _oComando, "DadosLoja") = True AndAlso dtLoja.Rows.Count > 0 Then
                dtReturn = dtLoja
            End If
        Catch ex As Exception
            Throw New Exception("DadosLoja -" & vbNewLine & ex.Message)
        End Try
        Return dtReturn
    End Function

    ''' <summary>
    ''' Builds the &lt;entradaMedicamentos&gt; blocks for purchases. Each summary row with flag 'R'
    ''' and COMPRA above zero triggers that day's entry detail query, and each detail row becomes
    ''' one block; the detail rows are also merged into dtEntradas for the caller. The count added
    ''' to _sMsg sums the summary COMPRA values, not the detail rows.
    ''' </summary>
    Private Function Entrada(ByRef dtMovimentacao As DataTable, ByRef dtEntradas As DataTable) As String
        Dim sReturn As String
        Dim dtAux As DataTable
        Dim iCont As Integer = 0

        Try
            sReturn = String.Empty
            For iCont1 As Integer = 0 To dtMovimentacao.Rows.Count - 1
                Dim row As DataRow = dtMovimentacao.Rows(iCont1)
                Dim sData As String = String.Empty

                sData = dtMovimentacao.Rows(iCont1)("DTA_MOVIMENTACAO").ToString

                ' Only purchase rows ('R') are handled here. 'V' rows go to Saida and 'M' rows to
                ' Outros, and all three read the same summary table.
                If dtMovimentacao.Rows(iCont1)("FLG_MOVIMENTACAO").ToString = "R" AndAlso dtMovimentacao.Rows(iCont1)("COMPRA") > 0 Then
                    ' Pesquisar no Banco de Dados a Movimentação
                    iCont += objAUX.FormatDec(dtMovimentacao.Rows(iCont1)("COMPRA"), 0, True)
                    ' The summary row's FLG_OPERACAO and FLG_MOVIMENTACAO are passed through to
                    ' narrow the detail query to that day and kind.
                    dtAux = MovimentacaoEntrada(sData, dtMovimentacao.Rows(iCont1)("FLG_OPERACAO"), dtMovimentacao.Rows(iCont1)("FLG_MOVIMENTACAO"))

                    If dtAux.Rows.Count > 0 Then
                        ' On first use, dtEntradas gets the detail schema with no rows, so Merge
                        ' can add rows to it. Later days keep adding to the same table.
                        If dtEntradas Is Nothing Then
                            dtEntradas = New DataTable
                            dtEntradas = dtAux.Clone
                            dtEntradas.Rows.Clear()
                        End If
                        dtEntradas.Merge(dtAux)
                        For iCont2 As Integer = 0 To dtAux.Rows.Count - 1
                            Dim rowAux = dtAux.Rows(iCont2)

                            ' Records products whose MS code fails the 13-character check, so the
                            ' warning can be shown before transmission.
                            VerificarProdutosMS(rowAux("COD_PRODUTO").ToString, rowAux("COD_MS").ToString)

                            sReturn &= "<entradaMedicamentos>" & vbNewLine
                            sReturn &= "<notaFiscalEntradaMedicamento>" & vbNewLine

                            ' Número da Nota fiscal
                            sReturn &= "<numeroNotaFiscal>" & rowAux("NRO_NOTA").ToString
                            sReturn &= "</numeroNotaFiscal>" & vbNewLine

                            ' Tipo de Operação da Nota Fiscal
                            sReturn &= "<tipoOperacaoNotaFiscal>" & rowAux("TIPO_OPERACAO").ToString
                            sReturn &= "</tipoOperacaoNotaFiscal>" & vbNewLine

                            ' Data da Nota Fiscal
                            sReturn &= "<dataNotaFiscal>" & rowAux("DTA_NOTA_FISCAL").ToString
                            sReturn &= "</dataNotaFiscal>" & vbNewLine

                            ' CNPJ de Origem
                            sReturn &= "<cnpjOrigem>" & rowAux("CNPJ_ORI").ToString
                            sReturn &= "</cnpjOrigem>" & vbNewLine

                            ' CNPJ de Destino
                            sReturn &= "<cnpjDestino>" & rowAux("CNPJ_DST").ToString
                            sReturn &= "</cnpjDestino>" & vbNewLine

                            sReturn &= "</notaFiscalEntradaMedicamento>" & vbNewLine

                            sReturn &= "<medicamentoEntrada>" & vbNewLine

                            sReturn &= "<classeTerapeutica>" & rowAux("CLASSE_TEP").ToString
                            sReturn &= "</classeTerapeutica>" & vbNewLine

                            sReturn &= "<registroMSMedicamento>" & rowAux("COD_MS").ToString
                            sReturn &= "</registroMSMedicamento>" & vbNewLine

                            ' Lot numbers are free text, so SecurityElement.Escape turns &, <, >,
                            ' quotes and apostrophes into entities. The other fields in this block
                            ' are written as they come.
                            sReturn &= "<numeroLoteMedicamento>" & System.Security.SecurityElement.Escape(rowAux("NRO_LOTE").ToString)
                            sReturn &= "</numeroLoteMedicamento>" & vbNewLine

                            sReturn &= "<quantidadeMedicamento>" & objAUX.FormatDec(rowAux("QTA_ENTRADA").ToString, 0, True)
                            sReturn &= "</quantidadeMedicamento>" & vbNewLine

                            sReturn &= "<unidadeMedidaMedicamento>" & rowAux("UNIDADE_MEDIDA").ToString
                            sReturn &= "</unidadeMedidaMedicamento>" & vbNewLine

                            sReturn &= "</medicamentoEntrada>" & vbNewLine

                            ' Data de Recebimento
                            sReturn &= "<dataRecebimentoMedicamento>" & rowAux("DTA_RECEBIMENTO").ToString
                            sReturn &= "</dataRecebimentoMedicamento>" & vbNewLine

                            sReturn &= "</entradaMedicamentos>" & vbNewLine

                            rowAux = Nothing
                        Next
                    End If
                End If
            Next

            ' Keep this label and the ';' as they are: GerarXMLSNGPC reads piece 1 of _sMsg as
            ' this line.
            _sMsg &= "Entradas : " & iCont & ";"


        Catch ex As Exception
            Throw New Exception("Entrada -" & vbNewLine & ex.Message)
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Sends the zipped file to the web service and records the attempt. The Base64 text is decoded
    ''' back to bytes and sent with the pharmacist's e-mail, password and the hash. A non-empty
    ''' reply is saved as a .retorno file, shown, logged as an occurrence and added to
    ''' enviados.json. An empty reply only shows an error and records nothing.
    ''' </summary>
    Protected Sub Envio(ByVal sArquivo As String, ByVal sHash As String, ByVal sCaminho As String)
        Dim ws As New wsSNGPC.sngpc

        Dim Retorno As String = New String("")
        Dim oWS As Ws

        Dim lArquivos As List(Of clsEnvios)
        Try
            lArquivos = Nothing
            ' The history is loaded before the call so the new entry is appended to the existing
            ' list rather than replacing it.
            ReadWriteEnviados("R", lArquivos)

            'Login e Senha do Usuario
            oWS.sEmail = _dtFarmaceutico.Rows(0)("EMAIL").ToString.Trim
            oWS.sSenha = _dtFarmaceutico.Rows(0)("PWD_SNGPC").ToString.Trim
            oWS.sHash = sHash
            ' The credentials come from row 0, which after DadosFarmaceutico is the chosen
            ' pharmacist.
            oWS.byArq = Convert.FromBase64String(sArquivo)

            _oShowAlert = New FrmShowAlert
            _oShowAlert.lblMSG.Text = "Enviando XML ..."
            _oShowAlert.Show()
            _oShowAlert.lblMSG.Refresh()
            _oShowAlert.Refresh()

            Retorno = ws.EnviaArquivoSNGPC(oWS.sEmail, oWS.sSenha, oWS.byArq, oWS.sHash)

            _oShowAlert.Dispose()

            If Retorno <> String.Empty Then
                If lArquivos Is Nothing Then lArquivos = New List(Of clsEnvios)
                Dim sNameArquivo As String = Path.GetFileNameWithoutExtension(sCaminho)
                ' Type, start and end come from the file name split on '_', pieces 2, 3 and 4. For
                ' SNGPC_MV_<start>_<end> that gives MV, <start> and <end>; an inventory name
                ' SNGPC_IN_<date> has no fourth piece. Enviado is 'S' when the lower-cased reply
                ' contains 'arquivo recebido com sucesso', else 'N'.
                lArquivos.Add(New clsEnvios With {.DataEnvio = Now, .Arquivo = sNameArquivo, .Tipo = objSTR.RetString(sNameArquivo, "_", 2).Trim, .Hash = oWS.sHash, .MensagemAnvisa = AnvisaMensagem(Retorno), .DataInicio = objSTR.RetString(sNameArquivo, "_", 3).Trim, .DataFim = objSTR.RetString(sNameArquivo, "_", 4).Trim, .Enviado = If(Retorno.ToLower.IndexOf("arquivo recebido com sucesso") > -1, "S", "N")})
                ' ChangeExtension keeps the XML's folder and base name, so the reply is saved as,
                ' for example, SNGPC_MV_<start>_<end>.retorno in the SNGPC folder.
                File.WriteAllText(Path.ChangeExtension(sCaminho, ".retorno"), Retorno)
                MessageBox.Show(Retorno.Replace("<br>", vbNewLine), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Ocorrencia logs the _sHash field set by CalcularMD5; when called from
                ' Transmissao it holds the same value as sHash.
                Ocorrencia()
                ReadWriteEnviados("W", lArquivos)
            Else
                MessageBox.Show("Não foi Possível enviar Arquivo, Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Throw New Exception("Envio -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user review the collected MS-code warnings before transmission. With no warnings it
    ''' returns True. Otherwise it loops on a three-button box, showing the EAN and code list each
    ''' time the user picks 'Exibir', and returns True only for 'Continuar'.
    ''' </summary>
    Private Function ExibirWarningCodMS() As Boolean
        Dim bReturn As Boolean = True
        If oProdutosMSWarning IsNot Nothing AndAlso oProdutosMSWarning.Count > 0 Then
            Dim oMsg As New SMessages
            Dim frm As New FormMsg
            ' 7 is DialogResult.No, which here is the middle button, labelled 'Exibir'. Starting
            ' at 7 makes the loop run at least once.
            Dim dlg As DialogResult = 7
            Do Until dlg <> 7
                dlg = oMsg.SvMsgBox("Atenção", "Foram Encontrados " & oProdutosMSWarning.Count & " Ocorrências do Código MS !", MessageBoxIcon.Exclamation, "Yes;No;Cancel", "Continua&r;E&xibir;&Cancelar", wTela, 7)
                If dlg = 7 Then
                    frm.rtMensagem.Text = ""
                    frm.rtMensagem.Text &= "EAN".PadRight(20) & " " & "Código MS".PadRight(15) & vbNewLine
                    frm.rtMensagem.Text &= "".PadRight(36, "="c) & vbNewLine
                    For Each oItem In oProdutosMSWarning
                        frm.rtMensagem.Text &= oItem.EAN.PadRight(20) & " " & oItem.CodMS & vbNewLine
                    Next
                    frm.ShowDialog(wTela)
                End If
            Loop
            ' 6 is DialogResult.Yes, the 'Continuar' button. 'Cancelar' gives False, and the
            ' caller then does not transmit.
            bReturn = (dlg = 6)
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' Writes the inventory XML (root mensagemSNGPCInventario) from the inventory query rows, one
    ''' &lt;entradaMedicamentos&gt; block per row. It then asks about insumos, saves the file, runs
    ''' the MS-code warning and, after confirmation, transmits. Nothing happens when the table has
    ''' no rows.
    ''' </summary>
    Protected Sub GerarXmlInventario(ByVal sArquivo As String, ByRef dtMovimentacao As DataTable, ByRef dtFarmaceutico As DataTable)
        Try
            _sLinha = String.Empty
            _sbDados = New StringBuilder

            ' Montar Cabeçalho
            If dtMovimentacao.Rows.Count > 0 Then
                ' _sCaminho changes here from the folder to the full XML path, which Transmissao
                ' and Envio use afterwards.
                _sCaminho = Path.Combine(_sCaminho, sArquivo)

                ' Cabeçalho
                _sLinha = "<?xml version=" & """" & "1.0" & """" & " " & "encoding=" & """" & "ISO-8859-1" & """" & "?>" & vbNewLine
                ' The emitter CNPJ is taken from NRO_CNPJ of the first inventory row. The <data>
                ' element is _sData, which Main sets to _sDataInicio before calling, split from
                ' yyyyMMdd into yyyy-MM-dd.
                _sLinha &= "<mensagemSNGPCInventario" & " " & "xmlns=" & """" & "urn:sngpc-schema" & """" & ">" & vbNewLine

                ' Montar Cabeçalho
                _sLinha &= "<cabecalho>" & vbNewLine

                ' Primeiro Bloco do Cabeçalho
                _sLinha &= "<cnpjEmissor>" & dtMovimentacao.Rows(0)("NRO_CNPJ").ToString
                _sLinha &= "</cnpjEmissor>" & vbNewLine

                ' Segundo Bloco do Cabeçalho -- CPF
                _sLinha &= "<cpfTransmissor>" & dtFarmaceutico.Rows(0)("NRO_CGCPF").ToString
                _sLinha &= "</cpfTransmissor>" & vbNewLine

                ' Terceiro Bloco do Cabeçalho
                _sLinha &= "<data>" & Mid(_sData, 1, 4) & "-" & Mid(_sData, 5, 2) & "-" & Mid(_sData, 7, 2)
                _sLinha &= "</data>" & vbNewLine
                _sLinha &= "</cabecalho>" & vbNewLine

                ' Montar Insumo e Medicamento
                _sLinha &= "<corpo>" & vbNewLine

                _sLinha &= "<medicamentos>" & vbNewLine
                Dim row As DataRow
                For iCont As Integer = 0 To dtMovimentacao.Rows.Count - 1
                    row = dtMovimentacao.Rows(iCont)

                    VerificarProdutosMS(row("COD_PRODUTO").ToString, row("COD_MS").ToString)

                    _sLinha &= "<entradaMedicamentos>" & vbNewLine
                    _sLinha &= "<medicamentoEntrada>" & vbNewLine
                    ' Inventory rows fill classeTerapeutica from COD_RECEITUARIO, and the quantity
                    ' comes from QTA_LOTE passed through objAUX.FormatDec.
                    _sLinha &= "<classeTerapeutica>" & row("COD_RECEITUARIO").ToString
                    _sLinha &= "</classeTerapeutica>" & vbNewLine

                    _sLinha &= "<registroMSMedicamento>" & row("COD_MS").ToString.Trim
                    _sLinha &= "</registroMSMedicamento>" & vbNewLine

                    _sLinha &= "<numeroLoteMedicamento>" & System.Security.SecurityElement.Escape(row("NRO_LOTE").ToString)
                    _sLinha &= "</numeroLoteMedicamento>" & vbNewLine

                    _sLinha &= "<quantidadeMedicamento>" & objAUX.FormatDec(row("QTA_LOTE").ToString, 0, True)
                    _sLinha &= "</quantidadeMedicamento>" & vbNewLine

                    _sLinha &= "<unidadeMedidaMedicamento>" & row("UNIDADE_MEDIDA").ToString
                    _sLinha &= "</unidadeMedidaMedicamento>" & vbNewLine

                    _sLinha &= "</medicamentoEntrada>" & vbNewLine

                    _sLinha &= "</entradaMedicamentos>" & vbNewLine
                    row = Nothing
                Next

                _sLinha &= "</medicamentos>" & vbNewLine

                ' The waiting alert is closed before the first modal question of this method.
                FechaShowAndNull(_oShowAlert)
                ' Answering No, or ending with an empty _sInsumo, writes an empty
                ' <insumos></insumos> element, so the body always contains one.
                If MessageBox.Show("Incluir Arquivos de Insumo ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    IncluirInsumos()
                    If _sInsumo <> String.Empty Then
                        _sLinha &= _sInsumo & vbNewLine
                    Else
                        _sLinha &= "<insumos>" & "</insumos>" & vbNewLine
                    End If
                Else
                    _sLinha &= "<insumos>" & "</insumos>" & vbNewLine
                End If

                _sLinha &= "</corpo>" & vbNewLine
                _sLinha &= "</mensagemSNGPCInventario>"

                ' Atribuir Linha ao String Builder
                _sbDados.Append(_sLinha)

                ' The file is written only when the buffer holds text, and only then does _bGerar
                ' become True.
                If _sbDados.ToString <> String.Empty Then
                    ' Verificar se o Arquivo Já Existe, se sim Exclui
                    If File.Exists(_sCaminho) Then File.Delete(_sCaminho)

                    ' Any file with the same name was deleted just before, so OpenOrCreate starts
                    ' from an empty file. The text is written with the system default encoding.
                    oWrite = New StreamWriter(New FileStream(_sCaminho, FileMode.OpenOrCreate), System.Text.Encoding.Default)

                    oWrite.WriteLine(_sbDados.ToString)
                    oWrite.Close()
                    ' The next statement keeps _bGerar True only if the MS-code warning was
                    ' accepted.
                    _bGerar = True
                End If

                ' Exibir o Warning dos Códigos MS que estão incorretos ou Inexistente
                _bGerar = _bGerar AndAlso ExibirWarningCodMS()

                ' Transmitindo o Arquivo
                If _bGerar = True Then
                    ' Transmission runs only after this confirmation; declining leaves the XML on
                    ' disk unsent.
                    If MessageBox.Show("Confirma a Transmissão do SNGPC Inventário ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' Transmitir o Arquivo Compacta
                        Transmissao(_sCaminho)
                    End If
                Else
                    MessageBox.Show("Não foi Possível gerar Arquivo XML !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("GerarXmlInventario -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the movement XML (root mensagemSNGPC) for _sDataInicio to _sDataFim. The header comes
    ''' from the store and pharmacist rows, then entries, sales and losses from Entrada, Saida and
    ''' Outros in that order, then the optional insumos. After the MS-code warning it shows the
    ''' counts plus the VerificaSemInfo lines for a first confirmation, and asks a second time
    ''' before Transmissao.
    ''' </summary>
    Private Sub GerarXMLSNGPC(ByVal sArquivo As String, ByRef dtMovimentacao As DataTable, ByRef dtFarmaceutico As DataTable)
        Dim dtEntradas As DataTable = Nothing
        Dim bGerar As Boolean = False
        Dim sMsgRodape As String = String.Empty
        Try
            _sLinha = String.Empty
            oWrite = Nothing

            ' _sCaminho becomes the full XML path here and stays so for Transmissao.
            _sCaminho = Path.Combine(_sCaminho, sArquivo)

            ' Cabeçalho
            _sLinha = "<?xml version=" & """" & "1.0" & """" & " " & "encoding=" & """" & "ISO-8859-1" & """" & "?>" & vbNewLine
            ' Unlike the inventory, the emitter CNPJ comes from _dtLoja, and the period is written
            ' as dataInicio and dataFim, each split from yyyyMMdd into yyyy-MM-dd.
            _sLinha &= "<mensagemSNGPC" & " " & "xmlns=" & """" & "urn:sngpc-schema" & """" & ">" & vbNewLine

            ' Montar Cabeçalho
            _sLinha &= "<cabecalho>" & vbNewLine

            ' Primeiro Bloco do Cabeçalho
            _sLinha &= "<cnpjEmissor>" & _dtLoja.Rows(0)("NRO_CNPJ").ToString
            _sLinha &= "</cnpjEmissor>" & vbNewLine

            ' Segundo Bloco do Cabeçalho
            _sLinha &= "<cpfTransmissor>" & dtFarmaceutico.Rows(0)("NRO_CGCPF").ToString
            _sLinha &= "</cpfTransmissor>" & vbNewLine

            ' Terceiro Bloco do Cabeçalho
            _sLinha &= "<dataInicio>" & Mid(_sDataInicio, 1, 4) & "-" & Mid(_sDataInicio, 5, 2) & "-" & Mid(_sDataInicio, 7, 2)
            _sLinha &= "</dataInicio>" & vbNewLine

            _sLinha &= "<dataFim>" & Mid(_sDataFim, 1, 4) & "-" & Mid(_sDataFim, 5, 2) & "-" & Mid(_sDataFim, 7, 2)
            _sLinha &= "</dataFim>" & vbNewLine

            _sLinha &= "</cabecalho>" & vbNewLine

            ' Montar Insumo e Medicamento

            _sLinha &= "<corpo>" & vbNewLine

            _sLinha &= "<medicamentos>" & vbNewLine

            ' With no movement rows (the user chose to continue in Main), <medicamentos> is
            ' written empty and no counts are added to _sMsg.
            If dtMovimentacao.Rows.Count > 0 Then
                ' Gerar Dados Entradas Xml
                _sLinha &= Entrada(dtMovimentacao, dtEntradas)

                ' Gerar Dados Saida Xml
                _sLinha &= Saida(dtMovimentacao)

                ' Gerar Dados Perdas Xml
                _sLinha &= Outros(dtMovimentacao)

            End If

            _sLinha &= "</medicamentos>" & vbNewLine

            If MessageBox.Show("Incluir Arquivos de Insumo ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                IncluirInsumos()
                If _sInsumo <> String.Empty Then
                    _sLinha &= _sInsumo & vbNewLine
                Else
                    _sLinha &= "<insumos>" & "</insumos>" & vbNewLine
                End If
            Else
                _sLinha &= "<insumos>" & "</insumos>" & vbNewLine
            End If

            _sLinha &= "</corpo>" & vbNewLine
            _sLinha &= "</mensagemSNGPC>"

            ' Atribuir Linha ao String Builder
            _sbDados.Append(_sLinha)

            If _sbDados.ToString <> String.Empty Then
                ' Verificar se o Arquivo Já Existe, se sim Exclui
                If File.Exists(_sCaminho) Then File.Delete(_sCaminho)

                oWrite = New StreamWriter(New FileStream(_sCaminho, FileMode.OpenOrCreate), System.Text.Encoding.Default)

                oWrite.WriteLine(_sbDados.ToString)
                oWrite.Close()
                _bGerar = True
            End If

            ' Exibir o Warning dos Códigos MS que estão incorretos ou Inexistente
            _bGerar = _bGerar AndAlso ExibirWarningCodMS()


            ' Transmitindo o Arquivo
            If _bGerar = True Then
                ' Pieces 1 to 3 of _sMsg are the 'Entradas', 'Vendas' and 'Outras Saidas' counts,
                ' in the order Entrada, Saida and Outros were called above.
                sMsgRodape = objSTR.RetString(_sMsg, ";", 1) & vbNewLine
                sMsgRodape &= objSTR.RetString(_sMsg, ";", 2) & vbNewLine
                sMsgRodape &= objSTR.RetString(_sMsg, ";", 3) & vbNewLine
                ' Verificar se Tem Movimentação sem Informação
                VerificaSemInfo(_sDataInicio, _sDataFim, ProPublicas.sCodLoja, sMsgRodape)

                ' VerificaSemInfo has appended its without-data and controlled counts to
                ' sMsgRodape. The alert is closed before the summary box opens.
                FechaShowAndNull(_oShowAlert)
                sMsgRodape &= "Confirma ? " & vbNewLine
                ' The first question confirms the totals; the second one, below, confirms the
                ' transmission itself.
                If MessageBox.Show(sMsgRodape, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    bGerar = True
                End If
                If bGerar = True Then
                    If MessageBox.Show("Confirma a Transmissão do SNGPC ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' Transmitir o Arquivo Compacta
                        Transmissao(_sCaminho)
                    End If
                Else
                    MessageBox.Show("Não foi Possível gerar Arquivo XML !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("GerarXMLSNGPC -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user choose a file through FormPSQ and keeps only the text from '&lt;insumos&gt;'
    ''' through '&lt;/insumos&gt;' in _sInsumo, to be pasted into the body unchanged. A blank
    ''' choice, or a file without '&lt;insumos&gt;', leaves _sInsumo as it was.
    ''' </summary>
    Protected Sub IncluirInsumos()
        Dim frmPsq As New FormPSQ
        Dim sAux As String
        Dim sInsumos As String = New String("")
        Try
            frmPsq.ShowDialog()
            sAux = frmPsq.PesquisaTextBox.Text
            If String.IsNullOrEmpty(sAux) = False Then
                Dim oStream As StreamReader = New StreamReader(sAux)

                sInsumos = String.Empty
                ' ReadLine drops the line endings, so each line is rejoined with vbNewLine.
                Do Until oStream.EndOfStream
                    sInsumos &= oStream.ReadLine & vbNewLine
                Loop
                oStream.Close()
                If sInsumos <> String.Empty AndAlso sInsumos.IndexOf("<insumos>") >= 0 Then
                    Dim iPos1 As Integer = sInsumos.IndexOf("<insumos>")
                    ' 10 is the length of '</insumos>', so the end position includes the closing
                    ' tag. Example: for 'x<insumos>a</insumos>y', iPos1 is 1 and '</insumos>'
                    ' starts at 11. Adding 10 gives 21, and 21 minus 1 is a length of 20, so the
                    ' substring is '<insumos>a</insumos>'.
                    Dim iPos2 As Integer = sInsumos.IndexOf("</insumos>") + 10
                    iPos2 = iPos2 - iPos1
                    sInsumos = sInsumos.Substring(iPos1, iPos2)

                    _sInsumo = sInsumos
                Else
                    frmPsq.Close()
                End If
            End If

        Catch ex As Exception
            Throw New Exception("IncluirInsumos -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point the screen calls after setting _opcao and the dates. It loads the pharmacist and
    ''' the store, runs the movement query for 'I' and 'S', then dispatches by _opcao. Exceptions
    ''' from the called methods end up in one message box, listing the failing method names from
    ''' outermost to innermost, because each catch prefixes its own name. The Finally closes any
    ''' waiting alert still open.
    ''' </summary>
    Public Sub Main()
        Dim dtAux As DataTable
        Dim bFarmaceutico As Boolean = False
        Try
            dtAux = New DataTable

            ' _sData defaults to today in DToS form; only the inventory path replaces it with
            ' _sDataInicio.
            _sData = _oData.DToS(Now)

            ' Verificar se a Tela Possui opção
            If String.IsNullOrEmpty(_opcao) = False Then
                ' Verificar se Tem Algum Farmaceutico Selecionado para gerar XML
                _dtFarmaceutico = DadosFarmaceutico()
                ' Every option, 'C' and 'U' included, needs this row, because the web service
                ' credentials come from it.
                If _dtFarmaceutico.Rows.Count > 0 Then bFarmaceutico = True

                If bFarmaceutico = False Then
                    MessageBox.Show("Selecione o Técnico Responsável para essa Loja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Dados da Loja
                    _dtLoja = DadosLoja()

                    ' Preciso Pesquisar Movimentações para o Inventário
                    If _opcao = "I" OrElse _opcao = "S" Then
                        ' Pesquisar Movimentações
                        _oShowAlert = Nothing : IniciaShow(_oShowAlert, "Aguarde, Pesquisando Movimentações !", wTela, 0, True)
                        ' Inventory uses the inventory query; 'S' uses the movements between the
                        ' two dates. Other options keep the empty dtAux created above.
                        dtAux = PsqMovimentacoes(_opcao)
                        FechaShowAndNull(_oShowAlert)

                    End If

                    ' With no rows, the inventory stops here, while the movement option asks
                    ' whether to send an empty period anyway.
                    If (_opcao = "I" AndAlso dtAux.Rows.Count <= 0) OrElse (_opcao = "S" AndAlso dtAux.Rows.Count <= 0) Then
                        If _opcao = "I" Then
                            MessageBox.Show("Não existe Movimentação a ser Enviada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        Else
                            If MessageBox.Show("Não existe Movimentação a ser Enviada! " & vbNewLine & "Continua ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                                Exit Sub
                            End If
                        End If
                    End If

                    ' Preciso Pesquisar todas as Movimentações que estão Pendentes.

                    Select Case _opcao
                        ' ConsultarEnvio closes this alert itself before showing the reply.
                        Case "C"
                            _oShowAlert = Nothing : IniciaShow(_oShowAlert, "Aguarde, Consultando !", wTela, 0, False)
                            ConsultarEnvio()
                            '' Está dentro deste método: FechaShowAndNull(_oShowAlert)
                        Case "I"

                            ' The inventory uses the start date as its file date, so the file is
                            ' named SNGPC_IN_<start>.xml.
                            _sData = _sDataInicio
                            IniciaShow(_oShowAlert, "Aguarde, Gerando Inventário (SNGPC) !" & vbNewLine & objDATA.SToC(_sData), wTela, 0, True)
                            GerarXmlInventario("SNGPC_IN_" & _sData & ".xml", dtAux, _dtFarmaceutico)
                        Case "U" ' Verificar se o Usuário Existe
                            ' validausuario checks each row of _dtFarmaceutico and shows one reply
                            ' per row.
                            _oShowAlert = Nothing : IniciaShow(_oShowAlert, "Aguarde, Verificando Usuário !", wTela, 0, False)
                            validausuario()
                        Case Else
                            ' Any other option, 'S' included, builds the movement file
                            ' SNGPC_MV_<start>_<end>.xml. Envio later reads the type and dates
                            ' back from this name.
                            IniciaShow(_oShowAlert, "Aguarde, Gerando Arquivo de Envio (SNGPC) !", wTela, 0, True)
                            GerarXMLSNGPC("SNGPC_MV_" & _sDataInicio & "_" & _sDataFim & ".xml", dtAux, _dtFarmaceutico)
                            ' Dentro do método: FechaShowAndNull(_oShowAlert)

                    End Select
                End If
            Else
                MessageBox.Show("Opção Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Errors are shown here rather than rethrown to the calling screen.
            MessageBox.Show("Main -" & vbNewLine & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShowAndNull(_oShowAlert)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the entry detail rows for one day, widening sData to 00:00:00 through 23:59:59.
    ''' Returns a new empty table without columns when the query fails or finds nothing, so callers
    ''' only need to test Rows.Count.
    ''' </summary>
    Protected Function MovimentacaoEntrada(ByRef sData As String, ByVal sOperacao As String, ByVal sFlgMov As String) As DataTable
        Dim dtReturnEnt As DataTable
        Dim dtEntrada As DataTable
        Try
            dtReturnEnt = New DataTable
            dtEntrada = New DataTable

            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.SNGPC_Entrada(String.Concat(sData, " 00:00:00"), sData & " 23:59:59", sOperacao, sFlgMov)
            If _oAdo.GenericReadSql(dtEntrada, _oComando, "Entrada") = True AndAlso dtEntrada.Rows.Count > 0 Then
                dtReturnEnt = dtEntrada
            End If
        Catch ex As Exception
            Throw New Exception("MovimentacaoEntrada -" & vbNewLine & ex.Message)
        End Try
        Return dtReturnEnt
    End Function

    ''' <summary>
    ''' Same day-range pattern as MovimentacaoEntrada, for the loss and other-exit detail rows used
    ''' by Outros.
    ''' </summary>
    Protected Function MovimentacaoOutros(ByRef sData As String, ByVal sOperacao As String, ByVal sFlgMov As String) As DataTable
        Dim dtReturn As DataTable
        Dim dtOutros As DataTable
        Try
            dtReturn = New DataTable
            dtOutros = New DataTable

            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.SNGPC_Outros(String.Concat(sData, " 00:00:00"), sData & " 23:59:59", sOperacao, sFlgMov)
            If _oAdo.GenericReadSql(dtOutros, _oComando, "Outros") = True AndAlso dtOutros.Rows.Count > 0 Then
                dtReturn = dtOutros
            End If
        Catch ex As Exception
            Throw New Exception("MovimentacaoOutros -" & vbNewLine & ex.Message)
        End Try
        Return dtReturn
    End Function

    ''' <summary>
    ''' Same day-range pattern, using the grouped sale query that Saida turns into sale blocks.
    ''' </summary>
    Protected Function MovimentacaoSaida(ByRef sData As String, ByVal sOperacao As String, ByVal sFlgMov As String) As DataTable
        Dim dtReturnSai As DataTable
        Dim dtSaida As New DataTable
        Try
            dtReturnSai = New DataTable

            ' Pesquisar no Banco de Dados a Movimentação
            _oComando = New GenericCommand
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.SNGPC_SaidaGroup(String.Concat(sData, " 00:00:00"), sData & " 23:59:59", sOperacao, sFlgMov)
            If _oAdo.GenericReadSql(dtSaida, _oComando, "Saida") = True AndAlso dtSaida.Rows.Count > 0 Then
                dtReturnSai = dtSaida
            End If
        Catch ex As Exception
            Throw New Exception("MovimentacaoSaida -" & vbNewLine & ex.Message)
        End Try
        Return dtReturnSai
    End Function

    ''' <summary>
    ''' Writes an occurrence for the store and the current user saying a send was made with hash
    ''' _sHash, stamped with the current time.
    ''' </summary>
    Private Sub Ocorrencia()
        Dim sData As String
        Try
            sData = DateTime.Now.ToString

            Util.Registra_Ocor("Envio de SNGPC Realizado. Hash : " & _sHash, _oData.DToST(sData, False), _sLoja, "V", ProPublicas.sUser, ProPublicas.sUser, Nothing)
        Catch ex As Exception
            Throw New Exception("Ocorrencia -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the &lt;saidaMedicamentoPerda&gt; blocks for losses. Each summary row with flag 'M'
    ''' and MOVIMENTACAO above zero triggers that day's detail query, and each detail row becomes
    ''' one block, with TIPO_MOVIMENTACAO as the loss reason.
    ''' </summary>
    Private Function Outros(ByRef dtMovimentacao As DataTable) As String
        Dim sReturn As String
        Dim dtAux As DataTable
        Dim iCont As Integer = 0

        Try
            sReturn = String.Empty
            For iCont1 As Integer = 0 To dtMovimentacao.Rows.Count - 1
                Dim row As DataRow = dtMovimentacao.Rows(iCont1)
                Dim sData As String = String.Empty

                sData = dtMovimentacao.Rows(iCont1)("DTA_MOVIMENTACAO").ToString

                If dtMovimentacao.Rows(iCont1)("FLG_MOVIMENTACAO").ToString = "M" AndAlso dtMovimentacao.Rows(iCont1)("MOVIMENTACAO") > 0 Then
                    ' Pesquisar no Banco de Dados a Movimentação
                    dtAux = MovimentacaoOutros(sData, dtMovimentacao.Rows(iCont1)("FLG_OPERACAO"), dtMovimentacao.Rows(iCont1)("FLG_MOVIMENTACAO"))

                    If dtAux.Rows.Count > 0 Then
                        For iCont2 As Integer = 0 To dtAux.Rows.Count - 1
                            Dim rowAux = dtAux.Rows(iCont2)

                            VerificarProdutosMS(rowAux("COD_PRODUTO").ToString, rowAux("COD_MS").ToString)

                            sReturn &= "<saidaMedicamentoPerda>" & vbNewLine

                            sReturn &= "<motivoPerdaMedicamento>" & rowAux("TIPO_MOVIMENTACAO").ToString
                            sReturn &= "</motivoPerdaMedicamento>" & vbNewLine

                            sReturn &= "<medicamentoPerda>" & vbNewLine

                            sReturn &= "<registroMSMedicamento>" & rowAux("COD_MS").ToString
                            sReturn &= "</registroMSMedicamento>" & vbNewLine

                            sReturn &= "<numeroLoteMedicamento>" & System.Security.SecurityElement.Escape(rowAux("NRO_LOTE").ToString)
                            sReturn &= "</numeroLoteMedicamento>" & vbNewLine

                            sReturn &= "<quantidadeMedicamento>" & objAUX.FormatDec(rowAux("QTD_PEDIDO").ToString, 0, True)
                            sReturn &= "</quantidadeMedicamento>" & vbNewLine

                            sReturn &= "<unidadeMedidaMedicamento>" & rowAux("UNIDADE_MEDIDA").ToString
                            sReturn &= "</unidadeMedidaMedicamento>" & vbNewLine

                            sReturn &= "</medicamentoPerda>" & vbNewLine

                            sReturn &= "<dataPerdaMedicamento>" & rowAux("DTA_MOVIMENTACAO").ToString
                            sReturn &= "</dataPerdaMedicamento>" & vbNewLine

                            sReturn &= "</saidaMedicamentoPerda>" & vbNewLine

                            ' Here the count sums QTD_PEDIDO of each detail row. Entrada and Saida
                            ' instead add the COMPRA and VENDAS columns of the summary rows.
                            iCont += objAUX.FormatDec(rowAux("QTD_PEDIDO").ToString, 0, True)
                            rowAux = Nothing
                        Next
                    End If
                End If
            Next

            _sMsg &= "Outras Saidas : " & iCont & ";"

        Catch ex As Exception
            Throw New Exception("Outros -" & vbNewLine & ex.Message)
        End Try
        Return sReturn
    End Function


    ''' <summary>
    ''' Shows the candidate pharmacists in FormBrowseRT and returns the rows whose
    ''' COD_USUARIO_SISTEMA equals the chosen value. An empty choice returns an empty table. The
    ''' form is closed in Finally on every path.
    ''' </summary>
    Private Function PsqFarmaceutico(ByRef dtAux As DataTable) As DataTable
        Dim dtReturn As DataTable
        Dim frm As New FormBrowseRT

        Try
            dtReturn = New DataTable

            If dtAux.Rows.Count > 0 Then
                frm._dtPesq = dtAux
                frm.Size = New Size(410, 350)
                frm.DGBrowseRT.Size = New Size(410, 350)
                frm.Text = "Responsavel Técnico"
                frm.ShowDialog()

                Dim sFarmaceutico As String = frm._sResult
                If String.IsNullOrEmpty(sFarmaceutico) = False Then
                    ' CopyToDataTable keeps the source columns, so the result has the same fields
                    ' as the candidate rows and later code can still read EMAIL, PWD_SNGPC and
                    ' NRO_CGCPF.
                    dtReturn = dtAux.Select("COD_USUARIO_SISTEMA ='" & sFarmaceutico & "'").CopyToDataTable

                End If
            End If

        Catch ex As Exception
            Throw New Exception("PsqFarmaceutico -" & vbNewLine & ex.Message)
        Finally
            frm.Close()
        End Try
        Return dtReturn
    End Function

    ''' <summary>
    ''' Runs the summary query: 'I' uses the inventory query with no dates, and any other value uses
    ''' the controlled movements between _sDataInicio 00:00:00 and _sDataFim 23:59:59. Returns an
    ''' empty table when nothing is found.
    ''' </summary>
    Private Function PsqMovimentacoes(ByRef sOpcao As String) As DataTable
        Dim dtReturn As DataTable
        Try
            Dim objtbl As New DataTable
            dtReturn = New DataTable

            ' Pesquisar Movimentações para Envio
            _oComando.Connection = GenericCommand.GenericConnection
            If sOpcao = "I" Then
                _oComando.CommandText = ClassComandos.SNGPC_Inventario()
            Else
                _oComando.CommandText = ClassComandos.MovimentacaoControlados(_sDataInicio & " 00:00:00", _sDataFim & " 23:59:59")
            End If
            If _oAdo.GenericReadSql(objtbl, _oComando, "Movimentacao") = True AndAlso objtbl.Rows.Count > 0 Then
                dtReturn = objtbl
            End If
        Catch ex As Exception
            Throw New Exception("PsqMovimentacoes -" & vbNewLine & ex.Message)
        End Try
        Return dtReturn
    End Function

    ''' <summary>
    ''' Reads or writes the send history in enviados.json: 'R' loads the list into oClass and 'W'
    ''' saves oClass. DataEnvio is stored as DataEnvioStr text. A read parses the text back into
    ''' DataEnvio; a write fills the text from DataEnvio and clears DataEnvio on each item, so the
    ''' caller's list loses those values. Returns True on a non-empty read or a saved file;
    ''' exceptions are absorbed and give False.
    ''' </summary>
    Private Function ReadWriteEnviados(sFuncao As String, ByRef oClass As Object) As Boolean
        Dim bReturn As Boolean = False

        Try
            Dim oJson As clsXMLJSonClass

            Select Case sFuncao
                Case "R" ' Ler
                    ' A missing file leaves oClass as it came in, which callers pass as Nothing.
                    If File.Exists(sFileJSON) Then
                        oJson = New clsXMLJSonClass

                        oClass = Nothing : oClass = oJson.GerarJSonToClass(Of List(Of clsEnvios))(File.ReadAllText(sFileJSON))
                        If oClass IsNot Nothing AndAlso oClass.Count > 0 Then
                            For Each oItem As clsEnvios In oClass
                                ' Items without DataEnvioStr keep DataEnvio empty. ConsultarEnvio
                                ' sorts and filters on this value.
                                If oItem.DataEnvioStr <> String.Empty Then oItem.DataEnvio = objDATA.SToDT(oItem.DataEnvioStr)
                            Next
                            bReturn = True
                        End If
                    End If

                Case "W" ' Escrever
                    If oClass IsNot Nothing AndAlso oClass.Count > 0 Then
                        oJson = New clsXMLJSonClass

                        Dim sAuxJSON As String = ""
                        For Each oItem As clsEnvios In oClass
                            ' Each date is written out as text and DataEnvio is cleared, so it
                            ' serialises as null and is stripped below.
                            oItem.DataEnvioStr = objDATA.DToST(oItem.DataEnvio.Value, False)
                            oItem.DataEnvio = Nothing
                        Next
                        sAuxJSON = oJson.GerarClassToJSON(Of List(Of clsEnvios))(oClass)

                        If sAuxJSON <> String.Empty Then
                            ' Null values of these three keys are removed, so the file holds only
                            ' values that were set. For example, an entry never queried keeps no
                            ' MensagemValidacao key.
                            sAuxJSON = RemoveNullJSON(sAuxJSON, {"DataEnvio", "MensagemValidacao", "Enviado"})
                            File.WriteAllText(sFileJSON, sAuxJSON)
                            bReturn = File.Exists(sFileJSON)
                        End If
                    End If

            End Select

        Catch ex As Exception

        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Removes '"tag":null' pairs from compact JSON text by plain string replacement. Example with
    ''' tag Enviado: {"A":1,"Enviado":null} has no match for the comma form, loses the bare pair to
    ''' give {"A":1,}, and the final step turns ',}' into '}'. It expects no spaces around ':' and
    ''' ','.
    ''' </summary>
    Private Function RemoveNullJSON(ByVal sJSON As String, ByVal asTags() As String) As String
        Dim sReturn As String

        sReturn = sJSON

        For Each sTag As String In asTags
            If sTag <> String.Empty Then
                sReturn = sReturn.Replace("""" & sTag & """" & ":null,", "")
                sReturn = sReturn.Replace("""" & sTag & """" & ":null", "")
            End If
        Next

        ' Removes the comma left behind when a removed pair was the last one in an object.
        sReturn = sReturn.Replace(",}", "}")

        Return sReturn
    End Function

    ''' <summary>
    ''' Builds the &lt;saidaMedicamentoVendaAoConsumidor&gt; blocks for sales. Each summary row with
    ''' flag 'V', operation 'S' and VENDAS above zero triggers that day's grouped sale query. Each
    ''' detail row becomes one block with the prescription, prescriber, buyer or patient, and the
    ''' medicine.
    ''' </summary>
    Private Function Saida(ByRef dtMovimentacao As DataTable) As String
        Dim sReturn As String
        Dim dtAux As DataTable = New DataTable

        Dim iCont As Integer = 0

        Try
            sReturn = String.Empty
            For iCont1 As Integer = 0 To dtMovimentacao.Rows.Count - 1
                Dim row As DataRow = dtMovimentacao.Rows(iCont1)
                Dim sData As String = String.Empty
                dtAux = New DataTable


                sData = dtMovimentacao.Rows(iCont1)("DTA_MOVIMENTACAO").ToString
                If dtMovimentacao.Rows(iCont1)("FLG_MOVIMENTACAO").ToString = "V" AndAlso dtMovimentacao.Rows(iCont1)("FLG_OPERACAO").ToString = "S" AndAlso dtMovimentacao.Rows(iCont1)("VENDAS") > 0 Then
                    ' Pesquisar no Banco de Dados a Movimentação
                    iCont += dtMovimentacao.Rows(iCont1)("VENDAS")
                    dtAux = MovimentacaoSaida(sData, dtMovimentacao.Rows(iCont1)("FLG_OPERACAO"), dtMovimentacao.Rows(iCont1)("FLG_MOVIMENTACAO"))

                    If dtAux.Rows.Count > 0 Then
                        For iCont2 As Integer = 0 To dtAux.Rows.Count - 1
                            Dim rowAux = dtAux.Rows(iCont2)
                            ' sAux is the receipt type converted through objAUX.IXROVELStrToInt
                            ' and back to text. It decides below between the buyer block and the
                            ' patient block.
                            Dim sAux As String = objAUX.IXROVELStrToInt(rowAux("TIPO_RECEITUARIO").ToString).ToString

                            sReturn &= "<saidaMedicamentoVendaAoConsumidor>" & vbNewLine
                            '' Tipo de Receituário 
                            sReturn &= "<tipoReceituarioMedicamento>" & rowAux("TIPO_RECEITUARIO").ToString
                            sReturn &= "</tipoReceituarioMedicamento>" & vbNewLine

                            ' Numero da Notificação
                            sReturn &= "<numeroNotificacaoMedicamento>" & rowAux("NRO_NOTIFICACAO").ToString
                            sReturn &= "</numeroNotificacaoMedicamento>" & vbNewLine

                            sReturn &= "<dataPrescricaoMedicamento>" & rowAux("DTA_PRESCRICAO").ToString
                            sReturn &= "</dataPrescricaoMedicamento>" & vbNewLine

                            ' Prescritor
                            sReturn &= "<prescritorMedicamento>" & vbNewLine

                            ' Nome do Médico
                            sReturn &= "<nomePrescritor>" & System.Security.SecurityElement.Escape(rowAux("PREESCRITOR").ToString)
                            sReturn &= "</nomePrescritor>" & vbNewLine

                            ' Nro Registro CRM / CRMV
                            sReturn &= "<numeroRegistroProfissional>" & rowAux("NRO_REGISTRO").ToString
                            sReturn &= "</numeroRegistroProfissional>" & vbNewLine

                            ' Conselho CRM / CRMV
                            sReturn &= "<conselhoProfissional>" & rowAux("CONSELHO").ToString
                            sReturn &= "</conselhoProfissional>" & vbNewLine

                            ' Estado do Médico
                            sReturn &= "<UFConselho>" & rowAux("UF_CONSELHO").ToString
                            sReturn &= "</UFConselho>" & vbNewLine

                            ' usoMedicamento follows: '2' when the council is CRMV, '1' otherwise.
                            sReturn &= "</prescritorMedicamento>" & vbNewLine

                            ' Uso do Medicamento Animal
                            sReturn &= "<usoMedicamento>" & If(rowAux("CONSELHO").ToString = "CRMV", "2", "1")
                            sReturn &= "</usoMedicamento>" & vbNewLine

                            ' Buyer data is written only for receipt types other than 5, and only
                            ' when a buyer name exists.
                            If sAux <> "5" AndAlso rowAux("COMPRADOR").ToString <> String.Empty Then
                                sReturn &= "<compradorMedicamento>" & vbNewLine

                                ' Nome do Comprador
                                sReturn &= "<nomeComprador>" & System.Security.SecurityElement.Escape(rowAux("COMPRADOR").ToString)
                                sReturn &= "</nomeComprador>" & vbNewLine

                                ' Tipo do Documento
                                sReturn &= "<tipoDocumento>" & rowAux("TIPO_DOCUMENTO").ToString
                                sReturn &= "</tipoDocumento>" & vbNewLine

                                ' Numero do Documento
                                sReturn &= "<numeroDocumento>" & rowAux("NRO_DOCUMENTO").ToString
                                sReturn &= "</numeroDocumento>" & vbNewLine

                                ' Emissor do Documento
                                sReturn &= "<orgaoExpedidor>" & rowAux("ORGAO").ToString
                                sReturn &= "</orgaoExpedidor>" & vbNewLine

                                ' UF do Documento
                                sReturn &= "<UFEmissaoDocumento>" & rowAux("UF_EMISSAO").ToString
                                sReturn &= "</UFEmissaoDocumento>" & vbNewLine

                                sReturn &= "</compradorMedicamento>" & vbNewLine
                            End If

                            ' Patient data is written only for type 5, not for CRMV prescriptions,
                            ' and only with a patient name, so a row gets at most one of the two
                            ' blocks.
                            If sAux = "5" AndAlso rowAux("CONSELHO").ToString <> "CRMV" AndAlso rowAux("DSC_PACIENTE").ToString <> String.Empty Then
                                sReturn &= "<pacienteMedicamento>" & vbNewLine

                                '  Nome do Paciente
                                sReturn &= "<nome>" & System.Security.SecurityElement.Escape(rowAux("DSC_PACIENTE").ToString)
                                sReturn &= "</nome>" & vbNewLine

                                ' Idade
                                sReturn &= "<idade>" & rowAux("NRO_IDADE").ToString
                                sReturn &= "</idade>" & vbNewLine

                                ' Meses / Ano
                                sReturn &= "<unidadeIdade>" & rowAux("UNIDADE_IDADE").ToString
                                sReturn &= "</unidadeIdade>" & vbNewLine

                                ' Sexo
                                sReturn &= "<sexo>" & rowAux("FLG_SEXO").ToString
                                sReturn &= "</sexo>" & vbNewLine

                                ' CID10
                                sReturn &= "<cid>" & rowAux("COD_CID").ToString
                                sReturn &= "</cid>" & vbNewLine

                                sReturn &= "</pacienteMedicamento>" & vbNewLine
                            End If

                            ' The medicine fields here read REGISTRO_MS and LOTE, while entries
                            ' and losses use COD_MS and NRO_LOTE.
                            sReturn &= "<medicamentoVenda>" & vbNewLine

                            ' Uso Prolongado 
                            sReturn &= "<usoProlongado>" & rowAux("FLG_PROLONGADO").ToString
                            sReturn &= "</usoProlongado>" & vbNewLine

                            ' Cod Ms do Medicametno
                            sReturn &= "<registroMSMedicamento>" & rowAux("REGISTRO_MS").ToString
                            sReturn &= "</registroMSMedicamento>" & vbNewLine

                            ' Numero do Lote
                            sReturn &= "<numeroLoteMedicamento>" & System.Security.SecurityElement.Escape(rowAux("LOTE").ToString)
                            sReturn &= "</numeroLoteMedicamento>" & vbNewLine

                            ' Quantidade
                            sReturn &= "<quantidadeMedicamento>" & objAUX.FormatDec(rowAux("QTD_MEDICAMENTO").ToString, 0, True)
                            sReturn &= "</quantidadeMedicamento>" & vbNewLine


                            sReturn &= "<unidadeMedidaMedicamento>" & rowAux("UNIDADE_MEDIDA").ToString
                            sReturn &= "</unidadeMedidaMedicamento>" & vbNewLine

                            sReturn &= "</medicamentoVenda>" & vbNewLine
                            sReturn &= "<dataVendaMedicamento>" & rowAux("DTA_MOVIMENTACAO").ToString
                            sReturn &= "</dataVendaMedicamento>" & vbNewLine

                            sReturn &= "</saidaMedicamentoVendaAoConsumidor>" & vbNewLine
                            rowAux = Nothing
                        Next
                    End If
                End If
            Next

            ' Piece 2 of _sMsg, read back by GerarXMLSNGPC.
            _sMsg &= "Vendas : " & iCont & ";"

        Catch ex As Exception
            Throw New Exception("Saida -" & vbNewLine & ex.Message)
        End Try
        Return sReturn
    End Function

    ''' <summary>
    ''' Runs the send chain on the written XML. Compactar sets _ArqZip and deletes the XML,
    ''' ConvertBase64 fills _Arq64 from that zip, CalcularMD5 fills _sHash from the same zip, and
    ''' Envio sends. Each step reads the field set by the step before, so the order must stay. The
    ''' first step that returns False shows its own message and stops the chain.
    ''' </summary>
    Protected Sub Transmissao(ByVal sCaminho As String)
        Try
            ' Compactar XML
            If Compactar(sCaminho) = False Then
                MessageBox.Show("Erro ao Compactar Arquivo !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' Converter para Base64
                If ConvertBase64(_ArqZip) = False Then
                    MessageBox.Show("Erro ao Converter Arquivo para Base 64 !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Calcular o MD5 do XML
                    If CalcularMD5(_ArqZip) = False Then
                        MessageBox.Show("Erro ao Gerar XML !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' Enviar Arquivo (Banco de Dados e ANVISA)

                        If String.IsNullOrEmpty(_Arq64) = False AndAlso String.IsNullOrEmpty(_sHash) = False Then
                            ' sCaminho still names the XML that Compactar deleted. It is passed
                            ' only so Envio can derive the file name parts and the .retorno path.
                            Envio(_Arq64, _sHash, sCaminho)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Transmissao -" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the web service's user check with the e-mail and SNGPC password of each pharmacist
    ''' row, and shows each reply together with the e-mail. Returns True after all rows were shown.
    ''' </summary>
    Private Function validausuario() As Boolean
        Dim bReturn As Boolean
        Dim ws As New wsSNGPC.sngpc
        Dim sMsg As String = New String("")
        Try
            bReturn = False

            ' After DadosFarmaceutico this table holds the matching or chosen pharmacist rows, so
            ' usually a single check runs.
            For iCont As Integer = 0 To _dtFarmaceutico.Rows.Count - 1
                sMsg = ws.ValidarUsuario(_dtFarmaceutico.Rows(iCont)("EMAIL").ToString.Trim, _dtFarmaceutico.Rows(iCont)("PWD_SNGPC").ToString.Trim)

                MessageBox.Show(sMsg & vbNewLine & "Email: " & _dtFarmaceutico.Rows(iCont)("EMAIL").ToString.Trim, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Next
            bReturn = True

        Catch ex As Exception
            Throw New Exception("Erro ValidaUsuario" & vbNewLine & ex.Message)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Appends extra lines to sAux for the confirmation box, from a two-table result for the store
    ''' and period. Table 0 gives the counts of purchases and sales without data, and table 1 the
    ''' counts of controlled purchases and sales. Only flags 'R' and 'V' add a line. The useful
    ''' output is the text added to sAux.
    ''' </summary>
    Private Function VerificaSemInfo(ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal sCodloja As String, ByRef sAux As String) As Boolean
        Dim bReturn As Boolean
        Dim dt As New DataSet
        Try
            bReturn = False

            ' Carrega Consulta 
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComandos.SemDados(sCodloja, sDtInicio, sDtFinal)

            ' Reading into a DataSet yields one DataTable per result set, and both tables 0 and 1
            ' are read below.
            If _oAdo.GenericReadSql(dt, _oComando, "Informacao") = True AndAlso dt.Tables.Count > 0 Then
                If dt.Tables(0).Rows.Count > 0 Then
                    ' Adicionar Linhas Qtd
                    For iCont As Integer = 0 To dt.Tables(0).Rows.Count - 1
                        With dt.Tables(0).Rows(iCont)
                            ' ToUpper lets lowercase flags match as well.
                            Select Case .Item("FLG_MOVIMENTACAO").ToString.ToUpper
                                Case "R"
                                    sAux &= "Compra(s) sem Dados: " & .Item("QTD_ITEM") & vbNewLine
                                Case "V"
                                    sAux &= "Venda(s) sem Dados: " & .Item("QTD_ITEM") & vbNewLine
                            End Select
                        End With
                    Next
                End If
                If dt.Tables(1).Rows.Count > 0 Then
                    ' Adicionar Linhas Controlado
                    For iCont As Integer = 0 To dt.Tables(1).Rows.Count - 1
                        With dt.Tables(1).Rows(iCont)
                            Select Case .Item("FLG_MOVIMENTACAO").ToString.ToUpper
                                Case "R"
                                    sAux &= "Compra(s) Controlado: " & .Item("QTD_ITEM") & vbNewLine
                                Case "V"
                                    sAux &= "Venda(s) Controlado: " & .Item("QTD_ITEM") & vbNewLine
                            End Select
                        End With
                    Next
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaSemInfo" & vbNewLine & ex.Message)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Moves a movement row's date one day forward when dtEntradas holds an entry received that
    ''' same day for the same lot and MS code. The row uses the LOTE and REGISTRO_MS columns of the
    ''' sale detail rows. The new date is written back into the row and returned. Without entries it
    ''' returns an empty string; without a match it returns the unchanged date.
    ''' </summary>
    Private Function VerificarEntradaMesmoDia(ByVal dtMovimento As DataTable, ByVal dtEntradas As DataTable, ByVal iPos As Integer) As String
        Dim sNewData As String = ""
        Try
            If dtEntradas IsNot Nothing AndAlso dtEntradas.Rows.Count > 0 Then
                sNewData = dtMovimento.Rows(iPos)("DTA_MOVIMENTACAO").ToString
                Dim aRows As DataRow()
                Dim sLote As String = dtMovimento.Rows(iPos)("LOTE").ToString
                Dim sCodMS As String = dtMovimento.Rows(iPos)("REGISTRO_MS").ToString
                ' A match needs an equal receipt date, lot and MS code, each compared as quoted
                ' text.
                aRows = dtEntradas.Select("DTA_RECEBIMENTO = " & "'" & sNewData & "'" & " and " & "NRO_LOTE = " & "'" & sLote & "'" & " and " & "COD_MS = " & "'" & sCodMS & "'")
                If aRows IsNot Nothing AndAlso aRows.Count > 0 Then
                    ' The '-' characters are stripped so the date can be parsed. It is advanced
                    ' one day, then rebuilt with '-' after positions 4 and 6, so a yyyy-MM-dd
                    ' value stays yyyy-MM-dd. Month and year ends roll over through the date type.
                    sNewData = _oData.DToS(_oData.SToD(sNewData.Replace("-", "")).AddDays(1))
                    sNewData = sNewData.Substring(0, 4) & "-" & sNewData.Substring(4, 2) & "-" & sNewData.Substring(6, 2)
                    dtMovimento.Rows(iPos)("DTA_MOVIMENTACAO") = sNewData
                End If
            End If
        Catch ex As Exception
            Throw New Exception("VerificarEntradaMesmoDia -" & vbNewLine & ex.Message)
        End Try
        Return sNewData
    End Function

    ''' <summary>
    ''' Collects products whose MS code is not a 13-character code starting with '1' into
    ''' oProdutosMSWarning, one entry per EAN; a repeated EAN overwrites the stored code. A blank
    ''' EAN is ignored. Any error is absorbed so that XML generation continues.
    ''' </summary>
    Private Sub VerificarProdutosMS(sEAN As String, sCodMS As String)
        Try
            sEAN = (sEAN & "").Trim : sCodMS = (sCodMS & "").Trim

            If sEAN <> String.Empty Then
                ' Não processar código de 13 dígitos que já começa com "1"
                If sCodMS <> String.Empty AndAlso sCodMS.Substring(0, 1) = "1" AndAlso sCodMS.Count = 13 Then
                    ' '@--@' is an internal marker meaning the code passed the check; it is never
                    ' stored in the list.
                    sCodMS = "@--@"
                End If

                ' Registrar os demais Códigos para o Aviso
                If sCodMS <> "@--@" Then
                    Dim iPos As Integer = -1

                    If oProdutosMSWarning Is Nothing Then
                        oProdutosMSWarning = New List(Of ProdutosMS)
                    Else
                        ' Looks up an existing entry for this EAN so each product appears only
                        ' once in the warning list.
                        iPos = oProdutosMSWarning.FindIndex(Function(oItem) oItem.EAN = sEAN)
                    End If

                    If iPos < 0 Then
                        oProdutosMSWarning.Add(New ProdutosMS)
                        iPos = oProdutosMSWarning.Count - 1
                    End If

                    ' A new or existing entry is overwritten with the latest code seen for this
                    ' EAN, including an empty code.
                    oProdutosMSWarning(iPos).EAN = sEAN
                    oProdutosMSWarning(iPos).CodMS = sCodMS
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Groups the values of one send call: the e-mail and SNGPC password from the pharmacist row,
    ''' the zip hash, and the zip bytes decoded from Base64.
    ''' </summary>
    Public Structure Ws
        Dim sEmail As String

        Dim sSenha As String

        Dim sHash As String

        Dim byArq() As Byte
    End Structure
End Class
