Imports System.IO
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik

''' <summary>
''' Builds printer command text for product labels from layout sections in Etiqueta.ini (current
''' directory) and rows of a DataTable. It produces one label unit per unit of the row's QTD column
''' and sends each finished batch to the "Saida da Impressora" output: a port or a printer, which
''' exists and takes each batch copied over it in turn.
''' </summary>
Public Class ImpLayLbl

    'Linhas de Código de Layout de Etiqueta sem Barra
    Public Function Ppla_Sem_Barra(ByVal dtRelatorio As DataTable, ByVal sModEtq As String) As Boolean
        ' Ppla variant without barcode checks, reading the output and debug settings directly from
        ' 7shop.ini under WINDIR. It either returns True or throws; the False set in the Catch
        ' never reaches the caller.
        Dim arrModeloEtq As New ArrayList '*** Array com os nomes dos campos de definição de etiqueta
        Dim arrEtiquetas As New ArrayList '*** Array das etiquetas montadas
        Dim iQtdCol As Integer = 1         '*** Quantidade de Etiquetas por folha
        Dim iCont As Integer = 1           '*** Auxiliar para controle de linhas de etiquetas
        Dim sCfgLay As String = New String("") '*** Retorno ao se ler Etiqueta.ini
        Dim sNomField As String = New String("") '*** Nome de Campo/Fórmula retornado ao ler layout de etiqueta
        Dim sTexto As String = New String("")    '*** Texto a ser montado para a etiqueta
        Dim sCoord As String = New String("")    '*** Coordenada da etiqueta(4 primeiras posições do campo)  
        Dim bImpBarra As Boolean = False         '*** Flag para identificar se devemos impimir Código de Barra
        Dim sTextoBarra As String = New String("") '*** Variável para montar código de barra
        Dim sCampo As String = New String("")    '*** Variável auxiliar para montagens 
        Dim sSaidaImp As String = New String("") '*** Saida da Impressora em que será enviada a etiqueta
        Dim sPathLay As String = New String("")  '*** Path do Arquivo de Layout de Etiqueta(lbl ou ppla)
        Dim sCabEtq As String = New String("")   '*** Cabeçalho da Etiqueta, p/ sempre ser enviado no início
        Dim sRodEtq As String = New String("")   '*** Rodapé da Etiqueta, p/ sempre ser enviado no início
        Dim objArq As StreamWriter = Nothing    '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim fsArq As FileStream     '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim sModoDebug As String = New String("")   '*** Auxiliar para controle de Modo Debug
        Dim sBufferImp As String = New String("")  '*** Auxiliar para armazenar buffer das etiquetas que serão geradas no modo Debug
        Dim sChaveLay As String = New String("")   '*** Linha da seção de layout que está sendo lida
        Dim sCampoLay As String = New String("")   '*** Identificador do campo retornado ao ler a linha do layout
        Dim sEtqFinal As String = New String("")   '*** Variável p/ montar etiqueta final

        Try
            iCont = 1
            iQtdCol = 1
            Ppla_Sem_Barra = False

            '*** Identifica o LBL(Ppla) correto a ser usado na Impressão ***'
            sPathLay = System.Environment.GetEnvironmentVariable("WINDIR") & "\7shop.ini"
            ' Etiqueta.ini is resolved against the process current directory, as are tempPrint.txt
            ' and ETIQUETA.TXT below.
            sCfgLay = CurDir() & "\"  'Return Diretório local
            sCfgLay = sCfgLay + "Etiqueta.ini" 'Agrega o nome do arquivo de Layout

            '*** Checa qual o destino da Impressão(Pode ser arquivo, LPT.. etc)
            objINI.VarIni("Etiqueta", "Saida da Impressora", sSaidaImp, sPathLay, "R")
            objINI.VarIni("Etiqueta", "Debug", sModoDebug, sPathLay, "R")
            ' Trim rejects a key holding only spaces; without this check an empty destination
            ' would reach File.Copy.
            If sSaidaImp.Trim.Length <= 0 Then
                Throw New Exception("ImprimeEtq -> Chave : 'Saida da Impressora' da Seção: 'Etiqueta', Não definida em 7Shop.ini ")
            End If

            '*** Ler Seção da Etiqueta p/ carregar Cabeçalho da Imp.
            Call objINI.oldLerSecao(sModEtq, arrModeloEtq, sCfgLay, True)
            If arrModeloEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " + sModEtq + " Não definida em Etiqueta.ini ")
            End If
            For iCont2 As Integer = 0 To arrModeloEtq.Count - 1
                ' IndexOf is case-sensitive and matches anywhere in the line, so any line
                ' containing "Columns" triggers the column read. Convert.ToInt32 throws on an
                ' empty or non-numeric value.
                If arrModeloEtq.Item(iCont2).ToString.Trim.IndexOf("Columns") >= 0 Then
                    objINI.VarIni(sModEtq, "Columns", sCampo, sCfgLay, "R")
                    iQtdCol = Convert.ToInt32(sCampo)
                ElseIf arrModeloEtq.Item(iCont2).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    ' Each printer command gets a leading Chr(2) (the string "02" converts to 2)
                    ' and a CRLF, in section order.
                    sCabEtq = sCabEtq + Chr("02") & objSTR.RetString(arrModeloEtq.Item(iCont2), "T=", 2) & vbCrLf
                    ' The Replace runs over the whole header built so far, so no ';' ever remains
                    ' in the command text.
                    sCabEtq = sCabEtq.Replace(";", "")
                End If
            Next iCont2

            '*** Ler Seção de final da Etiqueta
            Call objINI.oldLerSecao(sModEtq & "_RP", arrModeloEtq, sCfgLay, True)
            If arrModeloEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " & sModEtq & "_RP' Não definida em Etiqueta.ini ")
            End If
            For iCont3 As Integer = 0 To arrModeloEtq.Count - 1
                If arrModeloEtq.Item(iCont3).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sRodEtq = sRodEtq + objSTR.RetString(arrModeloEtq.Item(iCont3), "T=", 2) & vbCrLf
                    sRodEtq = sRodEtq.Replace(";", "")
                End If
            Next iCont3

            '*** Carrega Etiquetas para Impressão
            sCampo = ""
            ' iCont is the column (1..iQtdCol) the next unit goes into, and each column has its
            ' own layout section sModEtq_0N. A batch is flushed only when a unit would need column
            ' iQtdCol+1, so the last partial batch is added after the loops. Example: Columns=3
            ' and two rows with QTD 2 give one batch built from _01, _02, _03 and a second batch
            ' with only _01.
            For Cont = 0 To dtRelatorio.Rows.Count - 1
                ' A QTD of 0 or less yields no labels for that row. A DBNull or non-numeric QTD
                ' throws and ends the run before anything is sent.
                For Cont2 = 0 To Convert.ToInt32(dtRelatorio.Rows(Cont).Item("QTD")) - 1
                    If iCont > iQtdCol Then
                        arrEtiquetas.Add(sCabEtq & sCampo & sRodEtq)
                        iCont = 1
                        sCampo = String.Empty
                    End If

                    'Carrega Seção específica da Etiqueta
                    Call objINI.oldLerSecao(sModEtq & "_0" & iCont.ToString, arrModeloEtq, sCfgLay, True)
                    If arrModeloEtq.Count <= 0 Then
                        Throw New Exception("ImprimeEtq ->  Seção: " & sModEtq & "_0" & iCont.ToString & "' Não definida em Etiqueta.ini ")
                    End If

                    '*** Lê Seção linha a linha p/ montar as etiquetas
                    For iCont3 As Integer = 0 To arrModeloEtq.Count - 1
                        '*** Carregando e identificando conteúdo do campo a ser lido
                        sNomField = arrModeloEtq.Item(iCont3).ToString
                        sChaveLay = arrModeloEtq.Item(iCont3).ToString
                        ' sNomField is passed as both key and result, so its key text is replaced
                        ' by what VarIni returns. sChaveLay keeps the key, which LendoLinha checks
                        ' for "Campo".
                        objINI.VarIni(sModEtq, sNomField, sNomField, sCfgLay, "R")
                        Call LendoLinha(dtRelatorio.Rows(Cont), sNomField, sChaveLay, sTexto, sCampoLay, sTextoBarra, sCoord, bImpBarra)
                        '*** Concatenando campo ao valor já montado anteriormente
                        If sCoord <> String.Empty Then
                            sCampo = sCampo + sCoord + sTextoBarra + vbCrLf
                        End If
                    Next iCont3
                    iCont = iCont + 1
                Next Cont2
            Next Cont

            '*** Adiciona última Etiqueta ao Array
            If sCampo <> String.Empty Then
                arrEtiquetas.Add(sCabEtq & sCampo & sRodEtq)
            End If

            '*** Montagem das Etiquetas no Buffer para Download
            For iCont = 0 To arrEtiquetas.Count - 1
                sBufferImp = String.Empty
                sBufferImp = CStr(arrEtiquetas.Item(iCont))

                ' When Debug is "S" in any case, a copy of every batch is kept for ETIQUETA.TXT.
                If sModoDebug.ToUpper = "S" Then
                    sEtqFinal = sEtqFinal & sBufferImp & vbCrLf
                End If

                '*** Envia para a Impressora(nesta versão apenas arquivo)
                File.WriteAllText(CurDir() & "\tempPrint.txt", sBufferImp)
                File.Copy(CurDir() & "\tempPrint.txt", sSaidaImp, True)
                File.Delete(CurDir() & "\tempPrint.txt")
            Next iCont

            '*** Cria Arquivo de Debug com as Etiquetas montadas.
            If sEtqFinal <> String.Empty Then
                ' The delete is needed because FileMode.OpenOrCreate does not truncate. Without
                ' it, a shorter dump would leave the tail of the previous file behind.
                If File.Exists(CurDir() & "\ETIQUETA.TXT") = True Then
                    File.Delete(CurDir() & "\ETIQUETA.TXT")
                End If
                If sEtqFinal <> String.Empty Then
                    ' The output destination is appended after the batches so the dump shows where
                    ' they went. The dump is written only after every batch was sent, so a send
                    ' failure leaves no debug file.
                    sEtqFinal = sEtqFinal + vbCrLf + sSaidaImp
                End If
                fsArq = New FileStream(CurDir() & "\ETIQUETA.TXT", FileMode.OpenOrCreate)
                objArq = New StreamWriter(fsArq, System.Text.Encoding.Default)
                objArq.WriteLine(sEtqFinal)
                objArq.Close()
            End If
            Ppla_Sem_Barra = True
        Catch ex As Exception
            Ppla_Sem_Barra = False
            Throw ex
        Finally
            If objArq IsNot Nothing Then
                objArq.Close()
            End If

        End Try
    End Function

    'Linhas de Código de Layout de Etiqueta sem Barra
    Public Function Ppla_Sem_Barra(ByVal wTela As System.Windows.Forms.IWin32Window, ByVal dtRelatorio As DataTable, ByVal sModEtq As String, ByVal oTipo As Auxiliar.TipoConexao) As Boolean
        ' Overload that reads output and debug settings through ProPublicas.Configuracao with the
        ' store code and connection type, and supports a test mode. Otherwise it behaves like the
        ' overload above and either returns True or throws.
        Dim arrModeloEtq As New ArrayList '*** Array com os nomes dos campos de definição de etiqueta
        Dim arrEtiquetas As New ArrayList '*** Array das etiquetas montadas
        Dim iQtdCol As Integer = 1         '*** Quantidade de Etiquetas por folha
        Dim iCont As Integer = 1           '*** Auxiliar para controle de linhas de etiquetas
        Dim sCfgLay As String = New String("") '*** Retorno ao se ler Etiqueta.ini
        Dim sNomField As String = New String("") '*** Nome de Campo/Fórmula retornado ao ler layout de etiqueta
        Dim sTexto As String = New String("")    '*** Texto a ser montado para a etiqueta
        Dim sCoord As String = New String("")    '*** Coordenada da etiqueta(4 primeiras posições do campo)  
        Dim bImpBarra As Boolean = False         '*** Flag para identificar se devemos impimir Código de Barra
        Dim sTextoBarra As String = New String("") '*** Variável para montar código de barra
        Dim sCampo As String = New String("")    '*** Variável auxiliar para montagens 
        Dim sSaidaImp As String = New String("") '*** Saida da Impressora em que será enviada a etiqueta
        Dim sPathLay As String = New String("")  '*** Path do Arquivo de Layout de Etiqueta(lbl ou ppla)
        Dim sCabEtq As String = New String("")   '*** Cabeçalho da Etiqueta, p/ sempre ser enviado no início
        Dim sRodEtq As String = New String("")   '*** Rodapé da Etiqueta, p/ sempre ser enviado no início
        Dim objArq As StreamWriter = Nothing    '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim fsArq As FileStream     '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim sModoDebug As String = New String("")   '*** Auxiliar para controle de Modo Debug
        Dim sBufferImp As String = New String("")  '*** Auxiliar para armazenar buffer das etiquetas que serão geradas no modo Debug
        Dim sChaveLay As String = New String("")   '*** Linha da seção de layout que está sendo lida
        Dim sCampoLay As String = New String("")   '*** Identificador do campo retornado ao ler a linha do layout
        Dim sEtqFinal As String = New String("")   '*** Variável p/ montar etiqueta final
        Dim sAuxiliar As String = New String("")   '*** Auxiliar para leitura do modo de teste
        Dim bTeste As Boolean = False    '*** Abilita(True) o modo de teste de impressão de Etiqueta

        Try
            iCont = 1
            iQtdCol = 1
            Ppla_Sem_Barra = False

            '*** Identifica o LBL(Ppla) correto a ser usado na Impressão ***'
            sPathLay = System.Environment.GetEnvironmentVariable("WINDIR") & "\7shop.ini"
            sCfgLay = CurDir() & "\"  'Return Diretório local
            sCfgLay = sCfgLay + "Etiqueta.ini" 'Agrega o nome do arquivo de Layout

            '*** Verifica se está em modo de Teste
            objINI.VarIni("Etiqueta", "Teste", sAuxiliar, sPathLay, "R")
            ' In test mode ("S" in any case, read from 7shop.ini) everything is built and the
            ' debug dump is still written, but nothing is sent to the output.
            bTeste = (sAuxiliar.ToUpper = "S")

            '*** Pega Configuração de Impressão no Ambiente Correto
            ProPublicas.Configuracao(wTela, "Etiqueta", "Saida da Impressora", sSaidaImp, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, oTipo, "R")
            ProPublicas.Configuracao(wTela, "Etiqueta", "Debug", sModoDebug, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, oTipo, "R")
            If sSaidaImp.Trim.Length <= 0 Then
                Throw New Exception("ImprimeEtq -> Chave : 'Saida da Impressora' da Seção: 'Etiqueta', Não definida em 7Shop.ini ")
            End If

            '*** Ler Seção da Etiqueta p/ carregar Cabeçalho da Imp.
            Call objINI.oldLerSecao(sModEtq, arrModeloEtq, sCfgLay, True)
            If arrModeloEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " + sModEtq + " Não definida em Etiqueta.ini ")
            End If
            For iCont2 As Integer = 0 To arrModeloEtq.Count - 1
                If arrModeloEtq.Item(iCont2).ToString.Trim.IndexOf("Columns") >= 0 Then
                    objINI.VarIni(sModEtq, "Columns", sCampo, sCfgLay, "R")
                    iQtdCol = Convert.ToInt32(sCampo)
                ElseIf arrModeloEtq.Item(iCont2).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sCabEtq = sCabEtq & Chr("02") & objSTR.RetString(arrModeloEtq.Item(iCont2), "T=", 2) & vbCrLf
                    sCabEtq = sCabEtq.Replace(";", "")
                End If
            Next iCont2

            '*** Ler Seção de final da Etiqueta
            Call objINI.oldLerSecao(sModEtq & "_RP", arrModeloEtq, sCfgLay, True)
            If arrModeloEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " & sModEtq & "_RP' Não definida em Etiqueta.ini ")
            End If
            For iCont3 As Integer = 0 To arrModeloEtq.Count - 1
                If arrModeloEtq.Item(iCont3).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sRodEtq = sRodEtq & objSTR.RetString(arrModeloEtq.Item(iCont3), "T=", 2) & vbCrLf
                    sRodEtq = sRodEtq.Replace(";", "")
                End If
            Next iCont3

            '*** Carrega Etiquetas para Impressão
            sCampo = ""
            ' Same column batching as the first overload; sCampo was reset just above for the same
            ' reason.
            For Cont = 0 To dtRelatorio.Rows.Count - 1
                For Cont2 = 0 To Convert.ToInt32(dtRelatorio.Rows(Cont).Item("QTD")) - 1
                    If iCont > iQtdCol Then
                        arrEtiquetas.Add(sCabEtq & sCampo & sRodEtq)
                        iCont = 1
                        sCampo = String.Empty
                    End If

                    'Carrega Seção específica da Etiqueta
                    Call objINI.oldLerSecao(sModEtq & "_0" & iCont.ToString, arrModeloEtq, sCfgLay, True)
                    If arrModeloEtq.Count <= 0 Then
                        Throw New Exception("ImprimeEtq ->  Seção: " & sModEtq & "_0" & iCont.ToString & "' Não definida em Etiqueta.ini ")
                    End If

                    '*** Lê Seção linha a linha p/ montar as etiquetas
                    For iCont3 As Integer = 0 To arrModeloEtq.Count - 1
                        '*** Carregando e identificando conteúdo do campo a ser lido
                        sNomField = arrModeloEtq.Item(iCont3).ToString
                        sChaveLay = arrModeloEtq.Item(iCont3).ToString
                        objINI.VarIni(sModEtq, sNomField, sNomField, sCfgLay, "R")
                        Call LendoLinha(dtRelatorio.Rows(Cont), sNomField, sChaveLay, sTexto, sCampoLay, sTextoBarra, sCoord, bImpBarra)
                        '*** Concatenando campo ao valor já montado anteriormente
                        If sCoord <> String.Empty Then
                            sCampo = sCampo & sCoord & sTextoBarra & vbCrLf
                        End If
                    Next iCont3
                    iCont = iCont + 1
                Next Cont2
            Next Cont

            '*** Adiciona última Etiqueta ao Array
            If sCampo <> String.Empty Then
                arrEtiquetas.Add(sCabEtq & sCampo & sRodEtq)
            End If

            '*** Montagem das Etiquetas no Buffer para Download
            For iCont = 0 To arrEtiquetas.Count - 1
                sBufferImp = String.Empty
                sBufferImp = CStr(arrEtiquetas.Item(iCont))

                If sModoDebug.ToUpper = "S" Then
                    sEtqFinal = sEtqFinal & sBufferImp & vbCrLf
                End If

                '*** Envia para a Impressora(nesta versão apenas arquivo)
                If bTeste = False Then
                    File.WriteAllText(CurDir() & "\tempPrint.txt", sBufferImp)
                    File.Copy(CurDir() & "\tempPrint.txt", sSaidaImp, True)
                    File.Delete(CurDir() & "\tempPrint.txt")
                End If
            Next iCont

            '*** Cria Arquivo de Debug com as Etiquetas montadas.
            If sEtqFinal <> String.Empty Then
                If File.Exists(CurDir() & "\ETIQUETA.TXT") = True Then
                    File.Delete(CurDir() & "\ETIQUETA.TXT")
                End If
                If sEtqFinal <> String.Empty Then
                    sEtqFinal = sEtqFinal & vbCrLf & sSaidaImp
                End If
                fsArq = New FileStream(CurDir() & "\ETIQUETA.TXT", FileMode.OpenOrCreate)
                objArq = New StreamWriter(fsArq, System.Text.Encoding.Default)
                objArq.WriteLine(sEtqFinal)
                objArq.Close()
            End If
            Ppla_Sem_Barra = True
        Catch ex As Exception
            Ppla_Sem_Barra = False
            Throw ex
        Finally
            If objArq IsNot Nothing Then
                objArq.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Pplb variant: header commands get no Chr(2) prefix, and each field text is wrapped in double
    ''' quotes after its coordinate. Failures are rethrown as a new Exception whose message is
    ''' "Pplb_Sem_Barra", a CRLF and the original message; the original exception is not attached.
    ''' </summary>
    Public Function Pplb_Sem_Barra(ByVal wTela As System.Windows.Forms.IWin32Window, ByVal dtRelatorio As DataTable, ByVal sModEtq As String, ByVal oTipo As Auxiliar.TipoConexao) As Boolean
        Dim arrModeloEtq As New ArrayList   '*** Array com os nomes dos campos de definição de etiqueta
        Dim arrEtiquetas As New ArrayList   '*** Array das etiquetas montadas
        Dim iQtdCol As Integer = 1   '*** Quantidade de Etiquetas por folha
        Dim iCont As Integer = 1     '*** Auxiliar para controle de linhas de etiquetas
        Dim sCfgLay As String = New String("")        '*** Retorno ao se ler Etiqueta.ini
        Dim sNomField As String = New String("")      '*** Nome de Campo/Fórmula retornado ao ler layout de etiqueta
        Dim sTexto As String = New String("")         '*** Texto a ser montado para a etiqueta
        Dim sCoord As String = New String("")         '*** Coordenada da etiqueta(4 primeiras posições do campo)  
        Dim bImpBarra As Boolean = False       '*** Flag para identificar se devemos impimir Código de Barra
        Dim sTextoBarra As String = New String("")   '*** Variável para montar código de barra
        Dim sCampo As String = New String("")    '*** Variável auxiliar para montagens 
        Dim sSaidaImp As String = New String("")      '*** Saida da Impressora em que será enviada a etiqueta
        Dim sPathLay As String = New String("")       '*** Path do Arquivo de Layout de Etiqueta(lbl ou ppla)
        Dim sCabEtq As String = New String("")       '*** Cabeçalho da Etiqueta, p/ sempre ser enviado no início
        Dim sRodEtq As String = New String("")       '*** Rodapé da Etiqueta, p/ sempre ser enviado no início
        Dim objArq As StreamWriter       '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim fsArq As FileStream     '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim sModoDebug As String = New String("")   '*** Auxiliar para controle de Modo Debug
        Dim sBufferImp As String = New String("")  '*** Auxiliar para armazenar buffer das etiquetas que serão geradas no modo Debug
        Dim sChaveLay As String = New String("")   '*** Linha da seção de layout que está sendo lida
        Dim sCampoLay As String = New String("")   '*** Identificador do campo retornado ao ler a linha do layout
        Dim sEtqFinal As String = New String("")   '*** Variável p/ montar etiqueta final

        Try
            iCont = 1
            iQtdCol = 1
            Pplb_Sem_Barra = False

            '*** Identifica o LBL(Ppla) correto a ser usado na Impressão ***'
            sPathLay = System.Environment.GetEnvironmentVariable("WINDIR") & "\7shop.ini"
            sCfgLay = CurDir() & "\"  'Return Diretório local
            sCfgLay = sCfgLay + "Etiqueta.ini" 'Agrega o nome do arquivo de Layout

            '*** Pega Configuração de Impressão no Ambiente Correto
            ProPublicas.Configuracao(wTela, "Etiqueta", "Saida da Impressora", sSaidaImp, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, oTipo, "R")
            ProPublicas.Configuracao(wTela, "Etiqueta", "Debug", sModoDebug, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, oTipo, "R")
            If sSaidaImp.Trim.Length <= 0 Then
                Throw New Exception("ImprimeEtq -> Chave : 'Saida da Impressora' da Seção: 'Etiqueta', Não definida em 7Shop.ini ")
            End If

            '*** Ler Seção da Etiqueta p/ carregar Cabeçalho da Imp.
            Call objINI.oldLerSecao(sModEtq, arrModeloEtq, sCfgLay, True)
            If arrModeloEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " + sModEtq + " Não definida em Etiqueta.ini ")
            End If
            For iCont2 As Integer = 0 To arrModeloEtq.Count - 1
                If arrModeloEtq.Item(iCont2).ToString.Trim.IndexOf("Columns") >= 0 Then
                    objINI.VarIni(sModEtq, "Columns", sCampo, sCfgLay, "R")
                    iQtdCol = Convert.ToInt32(sCampo)
                ElseIf arrModeloEtq.Item(iCont2).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sCabEtq = sCabEtq & objSTR.RetString(arrModeloEtq.Item(iCont2), "T=", 2) & vbCrLf
                    sCabEtq = sCabEtq.Replace(";", "")
                End If
            Next iCont2

            '*** Ler Seção de final da Etiqueta
            Call objINI.oldLerSecao(sModEtq & "_RP", arrModeloEtq, sCfgLay, True)
            If arrModeloEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " & sModEtq & "_RP' Não definida em Etiqueta.ini ")
            End If
            For iCont3 As Integer = 0 To arrModeloEtq.Count - 1
                If arrModeloEtq.Item(iCont3).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sRodEtq = sRodEtq & objSTR.RetString(arrModeloEtq.Item(iCont3), "T=", 2) & vbCrLf
                    sRodEtq = sRodEtq.Replace(";", "")
                End If
            Next iCont3

            '*** Carrega Etiquetas para Impressão
            sCampo = ""
            For Cont = 0 To dtRelatorio.Rows.Count - 1
                For Cont2 = 0 To Convert.ToInt32(dtRelatorio.Rows(Cont).Item("QTD")) - 1
                    If iCont > iQtdCol Then
                        arrEtiquetas.Add(sCabEtq & sCampo & sRodEtq)
                        iCont = 1
                        sCampo = String.Empty
                    End If

                    'Carrega Seção específica da Etiqueta
                    Call objINI.oldLerSecao(sModEtq & "_0" & iCont.ToString, arrModeloEtq, sCfgLay, True)
                    If arrModeloEtq.Count <= 0 Then
                        Throw New Exception("ImprimeEtq ->  Seção: " & sModEtq & "_0" & iCont.ToString & "' Não definida em Etiqueta.ini ")
                    End If

                    '*** Lê Seção linha a linha p/ montar as etiquetas
                    For iCont3 As Integer = 0 To arrModeloEtq.Count - 1
                        '*** Carregando e identificando conteúdo do campo a ser lido
                        sNomField = arrModeloEtq.Item(iCont3).ToString
                        sChaveLay = arrModeloEtq.Item(iCont3).ToString
                        objINI.VarIni(sModEtq, sNomField, sNomField, sCfgLay, "R")
                        Call LendoLinha(dtRelatorio.Rows(Cont), sNomField, sChaveLay, sTexto, sCampoLay, sTextoBarra, sCoord, bImpBarra)
                        '*** Concatenando campo ao valor já montado anteriormente
                        If sCoord.Trim <> String.Empty Then
                            ' Example: coordinate P and text ABC produce P"ABC" followed by CRLF.
                            sCampo = sCampo & sCoord & Chr(34) & sTextoBarra & Chr(34) & vbCrLf
                        End If
                    Next iCont3
                    iCont = iCont + 1
                Next Cont2
            Next Cont

            '*** Adiciona última Etiqueta ao Array
            If sCampo <> String.Empty Then
                arrEtiquetas.Add(sCabEtq & sCampo & sRodEtq)
            End If

            '*** Montagem das Etiquetas no Buffer para Download
            For iCont = 0 To arrEtiquetas.Count - 1
                sBufferImp = String.Empty
                sBufferImp = CStr(arrEtiquetas.Item(iCont))

                If sModoDebug.ToUpper = "S" Then
                    sEtqFinal = sEtqFinal & sBufferImp & vbCrLf
                End If

                '*** Envia para a Impressora(nesta versão apenas arquivo)
                File.WriteAllText(CurDir() & "\tempPrint.txt", sBufferImp)
                File.Copy(CurDir() & "\tempPrint.txt", sSaidaImp, True)
                File.Delete(CurDir() & "\tempPrint.txt")
            Next iCont

            '*** Cria Arquivo de Debug com as Etiquetas montadas.
            If sEtqFinal <> String.Empty Then
                If File.Exists(CurDir() & "\ETIQUETA.TXT") = True Then
                    File.Delete(CurDir() & "\ETIQUETA.TXT")
                End If
                If sEtqFinal <> String.Empty Then
                    sEtqFinal = sEtqFinal & vbCrLf & sSaidaImp
                End If
                fsArq = New FileStream(CurDir() & "\ETIQUETA.TXT", FileMode.OpenOrCreate)
                objArq = New StreamWriter(fsArq, System.Text.Encoding.Default)
                objArq.WriteLine(sEtqFinal)
                objArq.Close()
            End If
            Pplb_Sem_Barra = True
        Catch ex As Exception
            Pplb_Sem_Barra = False
            Throw New Exception("Pplb_Sem_Barra" & vbCrLf & ex.Message)
        Finally
            If objArq IsNot Nothing Then
                objArq.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Ppla variant with barcode: the header, footer and column count come from LendoSecaoPpla, and
    ''' LendoLinha runs with barcode detection on, so a C entry naming COD_PRODUTO is
    ''' length-checked.
    ''' </summary>
    Public Function Ppla_Com_Barra(ByVal wTela As System.Windows.Forms.IWin32Window, ByVal dtRelatorio As DataTable, ByVal sEtiqueta As String, ByVal oTipo As Auxiliar.TipoConexao) As Boolean
        Dim arrEtiquetas As New ArrayList   '*** Array com os nomes dos campos de definição de etiqueta
        Dim arrEtqPrint As New ArrayList   '*** Array das etiquetas montadas
        Dim iQtdCol As Int32 = 1    '*** Quantidade de Etiquetas por folha
        Dim iLin As Int32 = 1        '*** Auxiliar para controle de linhas por etiqueta, isso porque na impressão transformamos campos com : LF ---> CRLF
        Dim iCol As Int32 = 1         '*** Auxiliar para controle das colunas de etiquetas
        Dim sCfgLay As String = New String("")        '*** Retorno ao se ler Etiqueta.ini
        Dim sCampo As String = New String("")         '*** Variável auxiliar para montagens 
        Dim sNomField As String = New String("")      '*** Nome de Campo/Fórmula retornado ao ler layout de etiqueta
        Dim sTexto As String = New String("")         '*** Texto a ser montado para a etiqueta
        Dim sCoord As String = New String("")         '*** Coordenada da etiqueta(4 primeiras posições do campo)  
        Dim bImpBarra As Boolean = False       '*** Flag para identificar se devemos impimir Código de Barra
        Dim sTextoBarra As String = New String("")   '*** Variável para montar código de barra
        Dim sPathLay As String = New String("")       '*** Path do Arquivo de Layout de Etiqueta(lbl ou ppla)
        Dim sSaidaImp As String = New String("")      '*** Saida da Impressora em que será enviada a etiqueta
        Dim sCabEtq As String = New String("")       '*** Cabeçalho da Etiqueta, p/ sempre ser enviado no início
        Dim sRodEtq As String = New String("")       '*** Rodapé da Etiqueta, p/ sempre ser enviado no início
        Dim sEtqFinal As String = New String("")  '*** Variável p/ montar etiqueta final
        Dim objArq As StreamWriter       '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim fsArq As FileStream     '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim sModoDebug As String = New String("")   '*** Auxiliar para controle de Modo Debug
        Dim sBufferImp As String = New String("")  '*** Auxiliar para armazenar buffer das etiquetas que serão geradas no modo Debug
        Dim sChaveLay As String = New String("")   '*** Linha da seção de layout que está sendo lida
        Dim sCampoLay As String = New String("")   '*** Identificador do campo retornado ao ler a linha do layout

        Try
            iCol = 1
            iQtdCol = 1
            Ppla_Com_Barra = False

            '*** Identifica o LBL(Ppla) correto a ser usado na Impressão ***'
            sPathLay = System.Environment.GetEnvironmentVariable("WINDIR") & "\7shop.ini"
            sCfgLay = CurDir() & "\Etiqueta.ini" 'Agrega o nome do arquivo de Layout

            '*** Checa qual o destino da Impressão(Pode ser arquivo, LPT.. etc)
            ProPublicas.Configuracao(wTela, "Etiqueta", "Saida da Impressora", sSaidaImp, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, oTipo, "R")
            ProPublicas.Configuracao(wTela, "Etiqueta", "Debug", sModoDebug, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, oTipo, "R")
            If sSaidaImp.Trim.Length <= 0 Then
                Throw New Exception("ImprimeEtq -> Chave : 'Saida da Impressora' da Seção: 'Etiqueta', Não definida em 7Shop.ini ")
            End If

            '*** Função para Ler Seções para carregar Cabeçalho(ppla) e Rodapé da Imp.
            Call LendoSecaoPpla(sEtiqueta, arrEtiquetas, sCfgLay, sCabEtq, sRodEtq, iQtdCol)

            '*** Carrega Etiquetas para Impressão
            sCampo = ""
            For Cont = 0 To dtRelatorio.Rows.Count - 1
                For Cont2 = 0 To Convert.ToInt32(dtRelatorio.Rows(Cont).Item("QTD")) - 1
                    If iCol > iQtdCol Then
                        arrEtqPrint.Add(sCabEtq & sCampo & sRodEtq)
                        iCol = 1
                        sCampo = String.Empty
                    End If

                    'Carrega Seção específica da Etiqueta
                    Call objINI.oldLerSecao(sEtiqueta & "_0" & iCol.ToString, arrEtiquetas, sCfgLay, True)
                    If arrEtiquetas.Count <= 0 Then
                        Throw New Exception("ImprimeEtq ->  Seção: " & sEtiqueta & "_0" & iCol.ToString & "' Não definida em Etiqueta.ini ")
                    End If

                    '*** Lê Seção linha a linha p/ montar as etiquetas
                    For iCont3 As Integer = 0 To arrEtiquetas.Count - 1
                        '*** Carregando e identificando conteúdo do campo a ser lido
                        sNomField = arrEtiquetas.Item(iCont3).ToString
                        sChaveLay = arrEtiquetas.Item(iCont3).ToString
                        objINI.VarIni(sEtiqueta, sNomField, sNomField, sCfgLay, "R")
                        ' Passing True turns on barcode detection for every layout line of this
                        ' label.
                        Call LendoLinha(dtRelatorio.Rows(Cont), sNomField, sChaveLay, sTexto, sCampoLay, sTextoBarra, sCoord, True)
                        '*** Concatenando campo ao valor já montado anteriormente
                        If sCoord.Trim <> String.Empty Then
                            sCampo = sCampo & sCoord & sTextoBarra & vbCrLf
                        End If
                    Next iCont3
                    iCol = iCol + 1
                Next Cont2
            Next Cont

            '*** Adiciona última Etiqueta ao Array
            If sCampo <> String.Empty And sCabEtq <> String.Empty Then
                arrEtqPrint.Add(sCabEtq & sCampo & sRodEtq)
            End If

            '*** Montagem das Etiquetas no Buffer para Download
            For iCont = 0 To arrEtqPrint.Count - 1
                sBufferImp = String.Empty
                sBufferImp = CStr(arrEtqPrint.Item(iCont))

                If sModoDebug.ToUpper = "S" Then
                    sEtqFinal = sEtqFinal & sBufferImp & vbCrLf
                End If

                '*** Envia para a Impressora(nesta versão apenas arquivo)
                File.WriteAllText(CurDir() & "\tempPrint.txt", sBufferImp)
                File.Copy(CurDir() & "\tempPrint.txt", sSaidaImp, True)
                File.Delete(CurDir() & "\tempPrint.txt")
            Next iCont

            '*** Cria Arquivo de Debug com as Etiquetas montadas.
            If sEtqFinal <> String.Empty Then
                If File.Exists(CurDir() & "\ETIQUETA.TXT") = True Then
                    File.Delete(CurDir() & "\ETIQUETA.TXT")
                End If
                If sEtqFinal <> String.Empty Then
                    sEtqFinal = sEtqFinal & vbCrLf & sSaidaImp
                End If
                fsArq = New FileStream(CurDir() & "\ETIQUETA.TXT", FileMode.OpenOrCreate)
                objArq = New StreamWriter(fsArq, System.Text.Encoding.Default)
                objArq.WriteLine(sEtqFinal)
                objArq.Close()
            End If
            Ppla_Com_Barra = True
        Catch ex As Exception
            Ppla_Com_Barra = False
            Throw ex
        Finally
            If objArq IsNot Nothing Then
                objArq.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Pplb variant with barcode: no Chr(2) header prefix, text quoted after the coordinate,
    ''' barcode detection on. An empty sEtiqueta skips the header and footer read, which leaves
    ''' sCabEtq empty and drops the final batch.
    ''' </summary>
    Public Function Pplb_Com_Barra(ByVal wTela As System.Windows.Forms.IWin32Window, ByVal dtRelatorio As DataTable, ByVal sEtiqueta As String, ByVal oTipo As Auxiliar.TipoConexao) As Boolean
        Dim arrEtiquetas As New ArrayList   '*** Array com os nomes dos campos de definição de etiqueta
        Dim arrEtqPrint As New ArrayList   '*** Array das etiquetas montadas
        Dim iQtdCol As Int32 = 1    '*** Quantidade de Etiquetas por folha
        Dim iLin As Int32 = 1        '*** Auxiliar para controle de linhas por etiqueta, isso porque na impressão transformamos campos com : LF ---> CRLF
        Dim iCol As Int32 = 1         '*** Auxiliar para controle das colunas de etiquetas
        Dim sCfgLay As String = New String("")        '*** Retorno ao se ler Etiqueta.ini
        Dim sCampo As String = New String("")         '*** Variável auxiliar para montagens 
        Dim sNomField As String = New String("")      '*** Nome de Campo/Fórmula retornado ao ler layout de etiqueta
        Dim sTexto As String = New String("")         '*** Texto a ser montado para a etiqueta
        Dim sCoord As String = New String("")         '*** Coordenada da etiqueta(4 primeiras posições do campo)  
        Dim bImpBarra As Boolean = False       '*** Flag para identificar se devemos impimir Código de Barra
        Dim sTextoBarra As String = New String("")   '*** Variável para montar código de barra
        Dim sPathLay As String = New String("")       '*** Path do Arquivo de Layout de Etiqueta(lbl ou ppla)
        Dim sSaidaImp As String = New String("")      '*** Saida da Impressora em que será enviada a etiqueta
        Dim sCabEtq As String = New String("")       '*** Cabeçalho da Etiqueta, p/ sempre ser enviado no início
        Dim sRodEtq As String = New String("")       '*** Rodapé da Etiqueta, p/ sempre ser enviado no início
        Dim sEtqFinal As String = New String("")  '*** Variável p/ montar etiqueta final
        Dim objArq As StreamWriter       '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim fsArq As FileStream     '*** Controle de Arquivo de Etiqueta txt. (a ser usado qdo Windows 32bits)
        Dim sModoDebug As String = New String("")   '*** Auxiliar para controle de Modo Debug
        Dim sBufferImp As String = New String("")  '*** Auxiliar para armazenar buffer das etiquetas que serão geradas no modo Debug
        Dim sChaveLay As String = New String("")   '*** Linha da seção de layout que está sendo lida
        Dim sCampoLay As String = New String("")   '*** Identificador do campo retornado ao ler a linha do layout

        Try
            iCol = 1
            iQtdCol = 1
            Pplb_Com_Barra = False

            '*** Identifica o LBL(Ppla) correto a ser usado na Impressão ***'
            sPathLay = System.Environment.GetEnvironmentVariable("WINDIR") & "\7shop.ini"
            sCfgLay = CurDir() & "\Etiqueta.ini" 'Agrega o nome do arquivo de Layout

            '*** Checa qual o destino da Impressão(Pode ser arquivo, LPT.. etc)
            ProPublicas.Configuracao(wTela, "Etiqueta", "Saida da Impressora", sSaidaImp, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, oTipo, "R")
            ProPublicas.Configuracao(wTela, "Etiqueta", "Debug", sModoDebug, ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, ProPublicas.sCodLoja, oTipo, "R")
            If sSaidaImp.Trim.Length <= 0 Then
                Throw New Exception("ImprimeEtq -> Chave : 'Saida da Impressora' da Seção: 'Etiqueta', Não definida em 7Shop.ini ")
            End If

            '*** Função para Ler Seções para carregar Cabeçalho(ppla) e Rodapé da Imp.
            If sEtiqueta <> String.Empty Then
                Call LendoSecaoPplb(sEtiqueta, arrEtiquetas, sCfgLay, sCabEtq, sRodEtq, iQtdCol)
            End If

            '*** Carrega Etiquetas para Impressão
            sCampo = ""
            For Cont = 0 To dtRelatorio.Rows.Count - 1
                For Cont2 = 0 To Convert.ToInt32(dtRelatorio.Rows(Cont).Item("QTD")) - 1
                    If iCol > iQtdCol Then
                        arrEtqPrint.Add(sCabEtq & sCampo & sRodEtq)
                        iCol = 1
                        sCampo = String.Empty
                    End If

                    'Carrega Seção específica da Etiqueta
                    Call objINI.oldLerSecao(sEtiqueta & "_0" & iCol.ToString, arrEtiquetas, sCfgLay, True)
                    If arrEtiquetas.Count <= 0 Then
                        Throw New Exception("ImprimeEtq ->  Seção: " & sEtiqueta & "_0" & iCol.ToString & "' Não definida em Etiqueta.ini ")
                    End If

                    '*** Lê Seção linha a linha p/ montar as etiquetas
                    For iCont3 As Integer = 0 To arrEtiquetas.Count - 1
                        '*** Carregando e identificando conteúdo do campo a ser lido
                        sNomField = arrEtiquetas.Item(iCont3).ToString
                        sChaveLay = arrEtiquetas.Item(iCont3).ToString
                        objINI.VarIni(sEtiqueta, sNomField, sNomField, sCfgLay, "R")
                        Call LendoLinha(dtRelatorio.Rows(Cont), sNomField, sChaveLay, sTexto, sCampoLay, sTextoBarra, sCoord, True)
                        '*** Concatenando campo ao valor já montado anteriormente
                        If sTextoBarra.Trim <> String.Empty Then
                            sCampo = sCampo & sCoord & Chr(34) & sTextoBarra & Chr(34) & vbCrLf
                        End If
                    Next iCont3
                    iCol = iCol + 1
                Next Cont2
            Next Cont

            '*** Adiciona última Etiqueta ao Array
            If sCampo <> String.Empty And sCabEtq <> String.Empty Then
                arrEtqPrint.Add(sCabEtq & sCampo & sRodEtq)
            End If

            '*** Montagem das Etiquetas no Buffer para Download
            For iCont = 0 To arrEtqPrint.Count - 1
                sBufferImp = String.Empty
                sBufferImp = CStr(arrEtqPrint.Item(iCont))

                If sModoDebug.ToUpper = "S" Then
                    sEtqFinal = sEtqFinal & sBufferImp & vbCrLf
                End If

                '*** Envia para a Impressora(nesta versão apenas arquivo)
                File.WriteAllText(CurDir() & "\tempPrint.txt", sBufferImp)
                File.Copy(CurDir() & "\tempPrint.txt", sSaidaImp, True)
                File.Delete(CurDir() & "\tempPrint.txt")
            Next iCont

            '*** Cria Arquivo de Debug com as Etiquetas montadas.
            If sEtqFinal <> String.Empty Then
                If File.Exists(CurDir() & "\ETIQUETA.TXT") = True Then
                    File.Delete(CurDir() & "\ETIQUETA.TXT")
                End If
                If sEtqFinal <> String.Empty Then
                    sEtqFinal = sEtqFinal & vbCrLf & sSaidaImp
                End If
                fsArq = New FileStream(CurDir() & "\ETIQUETA.TXT", FileMode.OpenOrCreate)
                objArq = New StreamWriter(fsArq, System.Text.Encoding.Default)
                objArq.WriteLine(sEtqFinal)
                objArq.Close()
            End If
            Pplb_Com_Barra = True
        Catch ex As Exception
            Pplb_Com_Barra = False
            Throw ex
        Finally
            If objArq IsNot Nothing Then
                objArq.Close()
            End If
        End Try
    End Function

    'Funçãp que irá ler o layout de etiqueta por linha, retornando o nome do campo a ser lido e conteúdo
    Private Function LendoLinha(ByVal drDados As DataRow, ByVal sChave As String, ByVal sVarField As String,
                                ByRef sConteudo As String, ByRef sCampo As String, ByRef sField As String, ByRef sCoordenadas As String, ByRef bBarra As Boolean) As Boolean
        ' Parses one layout line (sChave) whose entries are separated by ';' and have the form
        ' letter=value. C sets the field text: a DataRow column when sVarField contains "Campo",
        ' the literal value otherwise. X sets the coordinate. M formats the text already set, so
        ' within a line M must come after C. Outputs are ByRef and only overwritten by entries
        ' present. The function either returns True or throws.
        Dim iTamLim As Integer = 0   '*** Tamanho máximo do campo
        Dim iTamTrunc As Integer = 0  '*** Se maior que limite é preciso cortar
        Dim bIsBarra As Boolean = False
        Dim sTpBarra As String = String.Empty

        Try
            LendoLinha = False
            iTamLim = 0
            iTamTrunc = 0

            ' The loop runs once per ';' character, so a line without ';' yields no entries and
            ' leaves every output as it was.
            For iCont As Integer = 1 To objSTR.Occurs(sChave, ";")
                sConteudo = objSTR.RetString(sChave, ";", iCont)
                ' With two or more '=' the 2nd and 3rd pieces are taken as letter and value;
                ' otherwise the 1st and 2nd are taken.
                If objSTR.Occurs(sConteudo.ToUpper, "=") >= 2 Then
                    sCampo = objSTR.RetString(sConteudo, "=", 2)
                    sConteudo = objSTR.RetString(sConteudo, "=", 3)
                Else
                    sCampo = objSTR.RetString(sConteudo, "=", 1)
                    sConteudo = objSTR.RetString(sConteudo, "=", 2)
                End If

                ' Only the first character selects the entry type, and the match is
                ' case-sensitive. An empty letter throws here.
                Select Case sCampo.Chars(0)
                    'Identificar se é barra
                    Case "C"
                        ' In barcode mode the value holds "COD_PRODUTO" followed by the barcode
                        ' type. For example, "COD_PRODUTO13" gives column COD_PRODUTO and type
                        ' "13"; 11 is the length of "COD_PRODUTO". bIsBarra and sTpBarra are
                        ' locals, so this is decided anew for every layout line.
                        If bBarra AndAlso sConteudo.Trim.IndexOf("COD_PRODUTO") >= 0 Then
                            bIsBarra = True
                        End If
                        If bIsBarra Then
                            sTpBarra = sConteudo.Substring(sConteudo.Trim.IndexOf("COD_PRODUTO") + 11, sConteudo.Length - (sConteudo.Trim.IndexOf("COD_PRODUTO") + 11))
                            sConteudo = sConteudo.Substring(sConteudo.Trim.IndexOf("COD_PRODUTO"), 11)
                        End If

                        If sVarField.IndexOf("Campo") >= 0 Then
                            ' Indexing the row by a name it lacks throws. A DBNull value becomes
                            ' an empty string through ToString.
                            sField = drDados(sConteudo).ToString
                        Else
                            sField = sConteudo
                        End If
                    Case "X"
                        sCoordenadas = sConteudo
                    Case "M"
                        ' For a "C" mask the second piece is a 1-based start and the third a
                        ' length. Example: "C,3,5" on "CAMISETA AZUL" starts at index 2 and gives
                        ' "MISET". For any other mask the second piece is handed to
                        ' objAUX.FormatDec.
                        iTamLim = Convert.ToInt32(objSTR.RetString(sConteudo, ",", 2))
                        If sConteudo.Chars(0) = "C" Then
                            iTamTrunc = Convert.ToInt32(objSTR.RetString(sConteudo, ",", 3))
                        End If
                        If objSTR.RetString(sConteudo, ",", 1) = "C" Then
                            iTamLim = iTamLim - 1
                            sField = SubStr(sField, iTamLim, iTamTrunc)
                        Else
                            ' Convert.ToDecimal parses with the current culture. Swapping '.' for
                            ' ',' lets a dot-decimal value parse where the decimal separator is a
                            ' comma. Empty text throws.
                            If sField.IndexOf(".") >= 0 Then
                                sField = sField.Replace(".", ",")
                            End If
                            sField = objAUX.FormatDec(Convert.ToDecimal(sField), iTamLim, True)
                        End If
                    Case Else
                End Select
            Next iCont

            '*** Validação de Campo Encontrado
            If bIsBarra Then
                Select Case sTpBarra
                    Case "8"
                        If sField.Length <> Convert.ToInt32(sTpBarra) Then
                            sCoordenadas = String.Empty
                        End If
                    Case "12"
                        If sField.Length <> Convert.ToInt32(sTpBarra) Then
                            sCoordenadas = String.Empty
                        End If
                    Case "13"
                        If sField.Length <> Convert.ToInt32(sTpBarra) Then
                            sCoordenadas = String.Empty
                        End If
                    Case "14"
                        If sField.Length <> Convert.ToInt32(sTpBarra) Then
                            sCoordenadas = String.Empty
                        End If
                    Case Else
                        If sField.Length <> 8 AndAlso sField.Length <> 12 AndAlso sField.Length <> 13 AndAlso sField.Length <> 14 Then
                            sCoordenadas = String.Empty
                        End If
                End Select
            End If
            LendoLinha = True
        Catch ex As Exception
            LendoLinha = False
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Loads the header commands (each prefixed with ChrW(2)), the footer commands and the column
    ''' count for sNomeEtq. Exceptions are caught and only turn the result to False. The header and
    ''' footer strings are appended to, not reset, so callers must pass them empty.
    ''' </summary>
    Private Function LendoSecaoPpla(ByVal sNomeEtq As String, ByRef arrEtq As ArrayList, ByVal sLayLbl As String, ByRef sCabEtq As String, ByRef sRodEtq As String, ByRef iQtdCol As Int32) As Boolean
        Dim sAuxiliar As String = String.Empty
        Dim ex As Exception

        Try
            LendoSecaoPpla = False

            '*** Ler Seção da Etiqueta p/ carregar Cabeçalho da Imp.
            Call objINI.oldLerSecao(sNomeEtq, arrEtq, sLayLbl, True)
            If arrEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " + sNomeEtq + " Não definida em Etiqueta.ini ")
            End If

            For Cont As Int32 = 0 To arrEtq.Count - 1
                If arrEtq.Item(Cont).ToString.Trim.IndexOf("Columns") >= 0 Then
                    objINI.VarIni(sNomeEtq, "Columns", sAuxiliar, sLayLbl, "R")
                    iQtdCol = Convert.ToInt32(sAuxiliar)
                ElseIf arrEtq.Item(Cont).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sCabEtq = sCabEtq + ChrW("02") & objSTR.RetString(arrEtq.Item(Cont), "T=", 2) & vbCrLf
                    sCabEtq = sCabEtq.Replace(";", "")
                End If
            Next Cont

            '*** Ler Seção de final da Etiqueta
            Call objINI.oldLerSecao(sNomeEtq & "_RP", arrEtq, sLayLbl, True)
            If arrEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " & sNomeEtq & "_RP' Não definida em Etiqueta.ini ")
            End If

            For Cont As Int32 = 0 To arrEtq.Count - 1
                If arrEtq.Item(Cont).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sRodEtq = sRodEtq & objSTR.RetString(arrEtq.Item(Cont), "T=", 2) & vbCrLf
                    sRodEtq = sRodEtq.Replace(";", "")
                End If
            Next Cont
            LendoSecaoPpla = True
        Catch ex
            LendoSecaoPpla = False
        End Try
    End Function

    ''' <summary>
    ''' Same as LendoSecaoPpla, except header commands get no Chr(2) prefix.
    ''' </summary>
    Private Function LendoSecaoPplb(ByVal sNomeEtq As String, ByRef arrEtq As ArrayList, ByVal sLayLbl As String, ByRef sCabEtq As String, ByRef sRodEtq As String, ByRef iQtdCol As Int32) As Boolean
        Dim sAuxiliar As String = String.Empty
        Dim ex As Exception

        Try
            LendoSecaoPplb = False

            '*** Ler Seção da Etiqueta p/ carregar Cabeçalho da Imp.
            Call objINI.oldLerSecao(sNomeEtq, arrEtq, sLayLbl, True)
            If arrEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " + sNomeEtq + " Não definida em Etiqueta.ini ")
            End If

            For Cont As Int32 = 0 To arrEtq.Count - 1
                If arrEtq.Item(Cont).ToString.Trim.IndexOf("Columns") >= 0 Then
                    objINI.VarIni(sNomeEtq, "Columns", sAuxiliar, sLayLbl, "R")
                    iQtdCol = Convert.ToInt32(sAuxiliar)
                ElseIf arrEtq.Item(Cont).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sCabEtq = sCabEtq & objSTR.RetString(arrEtq.Item(Cont), "T=", 2) & vbCrLf
                    sCabEtq = sCabEtq.Replace(";", "")
                End If
            Next Cont

            '*** Ler Seção de final da Etiqueta
            Call objINI.oldLerSecao(sNomeEtq & "_RP", arrEtq, sLayLbl, True)
            If arrEtq.Count <= 0 Then
                Throw New Exception("ImprimeEtq ->  Seção: " & sNomeEtq & "_RP' Não definida em Etiqueta.ini ")
            End If

            For Cont As Int32 = 0 To arrEtq.Count - 1
                If arrEtq.Item(Cont).ToString.Trim.IndexOf("CMDIMPRESSORA") >= 0 Then
                    sRodEtq = sRodEtq & objSTR.RetString(arrEtq.Item(Cont), "T=", 2) & vbCrLf
                    sRodEtq = sRodEtq.Replace(";", "")
                End If
            Next Cont
            LendoSecaoPplb = True
        Catch ex
            LendoSecaoPplb = False
        End Try
    End Function

    ''' <summary>
    ''' Returns up to iCount characters from zero-based iPos. The result is "" when iPos is the last
    ''' index or beyond, so a start on the final character yields nothing. When the range runs past
    ''' the end, the inner catch returns from iPos up to, but not including, the last character. Any
    ''' other failure, including a null string, also returns "". Examples with "ABCDEF": (2,3) gives
    ''' "CDE", (2,10) gives "CDEF", (4,3) gives "E", and (5,1) gives "".
    ''' </summary>
    Protected Function SubStr(ByVal sString As String, ByVal iPos As Integer, ByVal iCount As Integer) As String
        Dim sRet As String = ""

        Try
            If sString.Length > (iCount - iPos) Then
                If iPos < (sString.Length - 1) Then
                    Try
                        If (iCount > sString.Length) Then
                            sRet = sString.Substring(iPos, sString.Length - iPos)
                        Else
                            sRet = sString.Substring(iPos, iCount)
                        End If

                    Catch exce As Exception
                        sRet = sString.Substring(iPos, sString.Length - (iPos + 1))
                    End Try
                Else
                    sRet = ""
                End If
            Else
                If iPos < (sString.Length - 1) Then
                    sRet = sString.Substring(iPos, sString.Length - iPos)
                Else
                    sRet = ""
                End If
            End If
            Return sRet
        Catch ex As Exception
            SubStr = ""
        End Try
    End Function
End Class
