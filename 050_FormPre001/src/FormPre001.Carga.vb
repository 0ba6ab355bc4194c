' Sets up the form, loads products for a store, downloads a configured file over FTP and builds
' SQL texts from field-map rows. On load it may ask for stores, lays out the supplier grid, reads
' supplier settings into _dtFor and either fills the form or leaves. The ftp routine may download
' the file into the local folder, then hands off to FtpExecuta, where the user decides what to do
' with the local copy. CarregaProd reuses the connection that the Load handler assigns to
' _oComando. MontaCampo grows INSERT and UPDATE texts in place through its ByRef arguments, so
' repeated calls with the same strings accumulate fields.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports System.IO
Imports Almevik.CommandPreco
Imports Almevik
Imports Almevik.StringConexao


Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

#Region "Variáveis Globais"

#End Region


    ''' <summary>
    ''' Loads products for one store into a fresh _dtProdutos. It returns True both when rows come
    ''' back and when none do (after a warning), so False means only that an exception occurred.
    ''' </summary>
    Private Function CarregaProd() As Boolean
        Dim sCodLoja As String = String.Empty
        Dim iLoja As Integer

        Try
            _oMsg = New FrmShowAlert()
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()

            _dtProdutos = New DataTable

            If ProPublicas.bMultiloja Then
                ' If FormLoja returned no stores, sCodLoja stays empty and the product query runs
                ' with an empty store code.
                If _frmLoja.arrCodLojas.Count > 0 Then

                    ' Uses the current store when it is among the picked ones, otherwise falls
                    ' back to the first picked store. Example: picked "02","05" with current "03"
                    ' gives "02"; with current "05" gives "05".
                    For iLoja = 0 To _frmLoja.arrCodLojas.Count - 1 Step 1
                        If ProPublicas.sCodLoja = _frmLoja.arrCodLojas(iLoja) Then
                            sCodLoja = ProPublicas.sCodLoja
                            Exit For
                        End If
                    Next

                    If sCodLoja = String.Empty Then
                        sCodLoja = _frmLoja.arrCodLojas(0)
                    End If

                End If
            Else
                sCodLoja = ProPublicas.sCodLoja

            End If

            _oComando.CommandText = CommandPreco.Produtos(sCodLoja)
            _oAdo.GenericReadSql(_dtProdutos, _oComando, "Produtos", Nothing, True)
            ' The wait alert is closed before any message box, so it is not left on screen behind
            ' the dialog.
            FechaShow(_oMsg)
            CarregaProd = _dtProdutos.Rows.Count > 0

            If Not CarregaProd Then
                MessageBox.Show(Me, "Produto da Loja " & sCodLoja & " Não Localizado !", "Atenção",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                ' An empty product list is only reported; it still counts as success for the
                ' caller.
                CarregaProd = True
            End If

        Catch ex As Exception
            FechaShow(_oMsg)
            MessageBox.Show(Me, ex.Message, "Erro CarregaProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Rebuilds the supplier grid from nothing and adds ten columns. Only Descricao (225 wide) is
    ''' visible; the hidden columns carry each supplier's FTP settings and flags.
    ''' </summary>
    Private Function Desenhar() As Boolean
        Try
            With FornecedorDataGridView

                If .Rows.Count > 0 Then
                    .Rows.Clear()
                End If

                If .Columns.Count > 0 Then
                    .Columns.Clear()
                End If

                .Columns.Add("Codigo", "Codigo")
                .Columns("Codigo").Visible = False

                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").Width = 225

                .Columns.Add("DSC_ARQUIVO_FTP", "FTP")
                .Columns("DSC_ARQUIVO_FTP").Visible = False
                .Columns.Add("DSC_ARQUIVO", "Arquivo")
                .Columns("DSC_ARQUIVO").Visible = False
                .Columns.Add("PWD_ARQUIVO_FTP", "Senha")
                .Columns("PWD_ARQUIVO_FTP").Visible = False
                .Columns.Add("DSC_USUARIO", "Usuário")
                .Columns("DSC_USUARIO").Visible = False
                .Columns.Add("FLAG_CADASTRO", "Cadastrar")
                .Columns("FLAG_CADASTRO").Visible = False
                .Columns.Add("DSC_CAMINHO", "Caminho")
                .Columns("DSC_CAMINHO").Visible = False
                .Columns.Add("FLG_PASSIVE", "PASSIVE")
                .Columns("FLG_PASSIVE").Visible = False
                .Columns.Add("FLG_COMUNICACAO", "COMUNICACAO")
                .Columns("FLG_COMUNICACAO").Visible = False

            End With

        Catch ex As Exception
            Desenhar = False
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Fetches FTP settings for _sTipo, may download the file into _sPasta, and then returns
    ''' FtpExecuta's answer about the local copy.
    ''' </summary>
    Private Function ftp() As Boolean
        Dim ofrmFtp As New Conexao.Util
        Dim sHost As String = String.Empty

        Try

            ' This runs before the checks below, which read the _strFtp fields.
            AlimentaDados(_sTipo)

            ' The confirmation is the last AndAlso term, so it appears only when host, password
            ' and user are all non-empty. Otherwise, or if the user answers No, no download
            ' happens and the existing local file goes straight to FtpExecuta.
            If _strFtp.sHost.ToString <> String.Empty AndAlso
                _strFtp.sPassword.ToString <> String.Empty AndAlso
                _strFtp.sUsuario.ToString <> String.Empty AndAlso
                MessageBox.Show(Me, "Confirma  Download do Arquivo ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                _oMsg = New FrmShowAlert()
                _oMsg.lblMSG.Text = "Efetuando DownLoad..."
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' This Return and the one after FtpFile still pass through Finally, which closes
                ' the download alert.
                If _strFtp.sNomeArq Is Nothing OrElse _strFtp.sNomeArq = String.Empty Then
                    MessageBox.Show(Me, "Não Existe Nome de Arquivo Configurado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                sHost = _strFtp.sHost

                ' The remote folder is appended after the host passes through AjeitaPath with "/".
                ' The local folder goes through AjeitaPath with "\" so the file name can be joined
                ' to it directly.
                objAUX.AjeitaPath(sHost, "/")
                sHost &= _strFtp.sPasta

                objAUX.AjeitaPath(_sPasta, "\")

                ' Passive mode is used only when sPassive is "S". The local target path is the
                ' same one FtpExecuta checks afterwards.
                If FtpFile("B", sHost, _strFtp.sUsuario, _strFtp.sPassword,
                           _sPasta & _strFtp.sNomeArq,
                           _strFtp.sPassive = "S") = False Then
                    Return False
                End If
            End If

            ' Reached after a download and also when it was skipped.
            ftp = FtpExecuta()
        Catch ex As Exception
            ftp = False
            MessageBox.Show(Me, ex.Message, "Erro ftp", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Sets up the form. If the supplier settings cannot be read or are empty, it closes through
    ''' Sair.
    ''' </summary>
    Private Sub FormPre001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try

            ' The store picker is modal and runs before any query, so arrCodLojas is filled before
            ' CarregaProd uses it.
            If ProPublicas.bMultiloja Then
                _frmLoja = New FormLoja
                _frmLoja.ShowDialog()
            End If

            _dtFor = New DataTable
            Desenhar()

            ' This is the only place here where _oComando gets its connection; CarregaProd relies
            ' on it having run.
            _oComando.Connection = Conexao.GenericCommand.GenericConnection
            _oComando.CommandText = DadosFornecedor()

            ' A failed read and an empty result get the same message.
            If _oAdo.GenericReadSql(_dtFor, _oComando, "Fornecedor", Nothing, True) AndAlso
                _dtFor.Rows.Count > 0 Then
                Preenche()
            Else
                MessageBox.Show(Me, "A Função Comunicação Não Está Configurada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPre001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Asks what to do with the local file. It returns True only for Atualizar; Deletar removes the
    ''' file, and cancelling or a missing file gives False.
    ''' </summary>
    Private Function FtpExecuta() As Boolean
        Dim ResultTra As New DialogResult
        Try
            FtpExecuta = False

            If File.Exists(_sPasta & _strFtp.sNomeArq) Then
                _oMessage = New SMessages()
                ' The buttons map Yes to Atualizar, No to Deletar and OK to Cancelar, with Yes as
                ' the default.
                ResultTra = _oMessage.SvMsgBox("Atenção",
                                               _sPasta & _strFtp.sNomeArq & vbNewLine &
                                               "Com Data De Modificação " & _oData.DToCT(File.GetLastWriteTime(_sPasta & _strFtp.sNomeArq)) & ".",
                                               MessageBoxIcon.Information,
                                               "Yes;No;OK;",
                                               "Atualizar;Deletar;Cancelar;" _
                                               , Me, DialogResult.Yes, ContentAlignment.MiddleCenter)

                Select Case ResultTra
                    Case DialogResult.Yes
                        Return True
                    Case DialogResult.No
                        ' Existence is checked again because the file may have changed while the
                        ' dialog was open.
                        If File.Exists(_sPasta & _strFtp.sNomeArq) Then
                            File.Delete(_sPasta & _strFtp.sNomeArq)
                        End If

                        Return False
                    Case DialogResult.OK
                        Return False
                    Case Else
                        Return False
                End Select
            Else
                MessageBox.Show(Me, "Arquivo " & _sPasta & _strFtp.sNomeArq & " Não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

        Catch ex As Exception
            ' The rethrow is caught by ftp, which shows the prefixed message as "Erro ftp".
            Throw New Exception("Erro FtpExecuta" & vbNewLine & ex.Message)
        End Try
    End Function

    Private Function MontaCampo(drcampos() As DataRow, ByRef sInsert As String,
                     ByRef sUpdate As String, bCorpo As Boolean
                     ) As Boolean

        Dim iPos As Integer = -1
        Dim iIni As Integer = -1
        Dim iFim As Integer = -1
        Dim sTabela As String = New String(CType(String.Empty, Char()))
        Dim sCampo As String = New String(CType(String.Empty, Char()))
        Dim dr As DataRow
        Try
            MontaCampo = False

            ' In body mode with a promotion code, both strings are seeded with a TB_PROMO_PRODUTO
            ' statement if still empty; the code's quotes are doubled.
            If bCorpo AndAlso
                _sCodPromo <> String.Empty Then
                If sInsert = String.Empty Then
                    sInsert = " INSERT INTO TB_PROMO_PRODUTO ( COD_PROMOCAO, QTD_COMPRE, QTD_PAGUE ) VALUES ( '" & _sCodPromo.Replace("'", "''") & "', 0, 0 )"
                End If
                If sUpdate = String.Empty Then
                    sUpdate = " UPDATE TB_PROMO_PRODUTO SET COD_PROMOCAO = '" & _sCodPromo.Replace("'", "''") & "' WHERE COD_PROMOCAO = '" & _sCodPromo.Replace("'", "''") & "' "
                End If
            ElseIf bCorpo AndAlso _sCodPromo = String.Empty Then
                Return False
            End If

            ' Rows with a null or empty DSC_TABELA are skipped entirely.
            For Each dr In drcampos
                If dr.Item("DSC_TABELA") IsNot DBNull.Value AndAlso
                    dr.Item("DSC_TABELA").ToString <> String.Empty Then
                    ' An existing INSERT INTO statement for the table means later fields are
                    ' merged into it. This includes the TB_PROMO_PRODUTO header
                    ' seeded above.
                    If sInsert.IndexOf(" INSERT INTO " & dr.Item("DSC_TABELA").ToString & " ( ") < 0 Then
                        ' Only NRO_DESCONTO gets an unquoted placeholder; every other field gets
                        ' '@FIELD'.
                        If dr.Item("DSC_CAMPO_TABELA").ToString = "NRO_DESCONTO" Then
                            sInsert &= " INSERT INTO " & dr.Item("DSC_TABELA").ToString & " ( " & dr.Item("DSC_CAMPO_TABELA").ToString _
                                       & " ) VALUES ( @" & dr.Item("DSC_CAMPO_TABELA").ToString & " ) " & vbNewLine
                        Else
                            sInsert &= " INSERT INTO " & dr.Item("DSC_TABELA").ToString & " ( " & dr.Item("DSC_CAMPO_TABELA").ToString _
                                       & " ) VALUES ( '@" & dr.Item("DSC_CAMPO_TABELA").ToString & "' ) " & vbNewLine
                        End If

                    Else
                        iPos = -1
                        iPos = sInsert.IndexOf(" INSERT INTO " & dr.Item("DSC_TABELA").ToString & " ( ")
                        ' 16 is the length of " INSERT INTO " (13) plus " ( " (3), so iPos lands
                        ' just after the open parenthesis. Example: " INSERT INTO TB_X ( A ) ..."
                        ' plus field B gives "( B, A )".
                        iPos += 16 + dr.Item("DSC_TABELA").ToString.Length
                        sInsert = sInsert.Substring(0, iPos) &
                                  dr.Item("DSC_CAMPO_TABELA").ToString & ", " & sInsert.Substring(iPos, sInsert.Length - iPos)
                        If dr.Item("DSC_CAMPO_TABELA").ToString = "NRO_DESCONTO" Then
                            iPos = -1
                            ' 12 is the length of " ) VALUES ( ". The value is prepended in the
                            ' same way as the column, so both lists stay aligned: "( B, A ) VALUES
                            ' ( '@B', '@A' )". This also holds for the seeded promotion header.
                            iPos = sInsert.IndexOf(" ) VALUES ( ", sInsert.IndexOf(" INSERT INTO " & dr.Item("DSC_TABELA").ToString & " ( ")) + 12
                            sInsert = sInsert.Substring(0, iPos) &
                                "@" & dr.Item("DSC_CAMPO_TABELA").ToString & ", " & sInsert.Substring(iPos, sInsert.Length - iPos)
                        Else
                            iPos = -1
                            iPos = sInsert.IndexOf(" ) VALUES ( ", sInsert.IndexOf(" INSERT INTO " & dr.Item("DSC_TABELA").ToString & " ( ")) + 12
                            sInsert = sInsert.Substring(0, iPos) &
                                "'@" & dr.Item("DSC_CAMPO_TABELA").ToString & "', " & sInsert.Substring(iPos, sInsert.Length - iPos)
                        End If
                    End If

                    If sUpdate.IndexOf(" UPDATE " & dr.Item("DSC_TABELA").ToString & " SET ") < 0 Then
                        sUpdate &= " UPDATE " & dr.Item("DSC_TABELA").ToString & " SET " & dr.Item("DSC_CAMPO_TABELA").ToString &
                                   " = '@" & dr.Item("DSC_CAMPO_TABELA").ToString & "' "
                    Else
                        iPos = -1
                        ' 13 is the length of " UPDATE " (8) plus " SET " (5). The new assignment
                        ' goes first with a trailing comma: "SET B = '@B', A = '@A'".
                        iPos = sUpdate.IndexOf(" UPDATE " & dr.Item("DSC_TABELA").ToString & " SET ") + 13
                        iPos += dr.Item("DSC_TABELA").ToString.Length
                        If dr.Item("DSC_CAMPO_TABELA").ToString = "NRO_DESCONTO" Then
                            sUpdate = sUpdate.Substring(0, iPos) & dr.Item("DSC_CAMPO_TABELA").ToString &
                                      " = @" & dr.Item("DSC_CAMPO_TABELA").ToString & ", " &
                                      sUpdate.Substring(iPos, sUpdate.Length - iPos)
                        Else
                            sUpdate = sUpdate.Substring(0, iPos) & dr.Item("DSC_CAMPO_TABELA").ToString &
                                      " = '@" & dr.Item("DSC_CAMPO_TABELA").ToString & "', " &
                                      sUpdate.Substring(iPos, sUpdate.Length - iPos)
                        End If
                    End If

                    ' iIni and iFim bound this table's UPDATE, ending at the next " UPDATE " or at
                    ' the end of the text, so WHERE is searched only inside it.
                    iIni = sUpdate.IndexOf(" UPDATE " & dr.Item("DSC_TABELA").ToString & " SET ")
                    iFim = sUpdate.IndexOf(" UPDATE ", iIni + 1)
                    If iFim < 0 Then iFim = sUpdate.Length
                    ' COD_PRODUTO is also added to the SET list above; here it becomes a WHERE
                    ' condition, put first with AND when a WHERE already exists.
                    If dr.Item("DSC_CAMPO_TABELA").ToString = "COD_PRODUTO" Then
                        If sUpdate.IndexOf("WHERE", iIni, iFim - iIni) >= 0 Then
                            iPos = -1
                            iPos = sUpdate.IndexOf("WHERE ", iIni, iFim - iIni) + 6
                            sUpdate = sUpdate.Substring(0, iPos) & " COD_PRODUTO = '@COD_PRODUTO' AND " &
                                      sUpdate.Substring(iPos, sUpdate.Length - iPos)

                        Else
                            ' With no WHERE yet, the condition goes at iFim, the end of this
                            ' table's statement and before any following UPDATE.
                            sUpdate = sUpdate.Substring(0, iFim) & " WHERE COD_PRODUTO = '@COD_PRODUTO' " & sUpdate.Substring(iFim)
                        End If
                    End If

                    ' COD_PROMOCAO is handled like COD_PRODUTO.
                    If dr.Item("DSC_CAMPO_TABELA").ToString = "COD_PROMOCAO" Then
                        If sUpdate.IndexOf("WHERE", iIni, iFim - iIni) >= 0 Then
                            iPos = -1
                            iPos = sUpdate.IndexOf("WHERE ", iIni, iFim - iIni) + 6
                            sUpdate = sUpdate.Substring(0, iPos) & " COD_PROMOCAO = '@COD_PROMOCAO' AND " &
                                      sUpdate.Substring(iPos, sUpdate.Length - iPos)

                        Else
                            sUpdate = sUpdate.Substring(0, iFim) & " WHERE COD_PROMOCAO = '@COD_PROMOCAO' " & sUpdate.Substring(iFim)
                        End If

                    End If

                End If

            Next

            ' The table name comes from the first row; an empty array throws here, which ends in
            ' the message and False.
            sTabela = drcampos(0).Item("DSC_TABELA").ToString

            VerificaCmd(sInsert, sUpdate, sTabela)

            Return True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MontaCampo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

End Class
