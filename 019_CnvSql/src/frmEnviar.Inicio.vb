Imports Conexao.Util

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connects to the store's database from Dados.cfg, as the reconnection in Mensagem does, so that
    ''' the send finds strDados filled in. Without a connection the screen stays open and says so.
    ''' </summary>
    Private Sub frmEnviar_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            strDados = New Server
            If VerDadosInicial(Me, strDados, GenericCommand.GenericConnection, sCodLoja:=sCodLoja) Then
                oComando.Connection = GenericCommand.GenericConnection
            Else
                rtError.Text = "Não Esta Conectado"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro frmEnviar_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Gives the send button back once a run ends (the run disables it).</summary>
    Private Sub F12Botao()
        If Me.InvokeRequired Then
            Me.Invoke(New HabBnt(AddressOf F12Botao))
        Else
            btnEnviar.Enabled = True
        End If
    End Sub

    ''' <summary>The run's messages as the screen shows them, for the closing log entry.</summary>
    Private Function PegaMsg() As String
        If Me.InvokeRequired Then Return CStr(Me.Invoke(New GetMsg(AddressOf PegaMsg)))
        Return rtError.Text
    End Function

    ''' <summary>After the reconnection failed: logs the step that lost the database and, with bParar, stops the run.</summary>
    Private Sub PararThread(ByVal bParar As Boolean, ByVal sFuncao As String)
        If Me.InvokeRequired Then
            Me.Invoke(New dlParar(AddressOf PararThread), bParar, sFuncao)
        Else
            Mensagem(sFuncao & " --> " & _sMsgQueda, False)
            If bParar Then Sair(False)
        End If
    End Sub

    ''' <summary>Copies the kit lines of prdkit.dbf into TB_KIT for the store, updating a line it already holds.</summary>
    Private Function Kit() As Boolean
        Dim dtKit As DataTable
        Dim dtTem As DataTable
        Try
            MostrarNatela("Kit")
            dtKit = ClassDbf.BuscaKit()
            For I As Integer = 0 To dtKit.Rows.Count - 1
                MostrarNatela("Kit", dtKit.Rows.Count - 1, I)
                Try
                    dtTem = New DataTable
                    oComando.CommandText = CommandCnvsql.SelectPrdKit
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODPRODUTO", Trim(dtKit.Rows(I).Item("cd_prd")))
                        .AddWithValue("@CODKIT", Trim(dtKit.Rows(I).Item("cd_kit")))
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").Trim)
                    End With
                    If _sqlAdapter.GenericReadSql(dtTem, oComando, "Kit") AndAlso dtTem.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdatePrdKit
                    Else
                        oComando.CommandText = CommandCnvsql.InsertPrdKit
                    End If
                    oComando.Parameters.AddWithValue("@QTAPEDIDO", CDec(dtKit.Rows(I).Item("qt_ped")))
                    Kit = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch ex As Exception
                    Mensagem("KIT -->" & vbNewLine & "Kit = " & Trim(dtKit.Rows(I).Item("cd_kit")) & " e Produto = " & Trim(dtKit.Rows(I).Item("cd_prd")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
                End Try
            Next
        Catch ex As Exception
            Mensagem("ERRO KIT -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine)
            Return False
        End Try
    End Function

#Region "Etapas sem conversão nestes arquivos"

    ''' <summary>A step the list offers whose conversion no file of this part holds: the log says so and nothing is sent.</summary>
    Private Function EtapaAusente(ByVal sEtapa As String) As Boolean
        Mensagem(sEtapa & " --> Conversão não disponível nesta versão.", False)
        Return False
    End Function

    Private Function EnviaArquivo() As Boolean
        Return EtapaAusente("Vendas")
    End Function

    Private Function Linha() As Boolean
        Return EtapaAusente("Linhas de Produtos")
    End Function

    Private Function Financeiro() As Boolean
        Return EtapaAusente("Financeiro")
    End Function

    Private Function Fabricante() As Boolean
        Return EtapaAusente("Fabricantes/Fornecedores")
    End Function


    Private Function Gavetas() As Boolean
        Return EtapaAusente("Gavetas")
    End Function

    Private Function ImpCheques() As Boolean
        Return EtapaAusente("Impressoras de Cheque")
    End Function

    Private Function ImpFiscais() As Boolean
        Return EtapaAusente("Impressoras Fiscais")
    End Function

    Private Function Parametros() As Boolean
        Return EtapaAusente("Parâmetros")
    End Function

    Private Function PBM() As Boolean
        Return EtapaAusente("PBM")
    End Function

    Private Function Psicotropico() As Boolean
        Return EtapaAusente("Psicotrópicos")
    End Function

    Private Function PlanoContas() As Boolean
        Return EtapaAusente("Plano de Contas")
    End Function

    Private Function Lote_Vencimento() As Boolean
        Return EtapaAusente("Lote/Validade")
    End Function

#End Region

End Class
