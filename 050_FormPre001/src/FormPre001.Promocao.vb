' Builds a promotion export for the supplier in the selected grid row. It reads that supplier's
' layout configuration with flag "M", then, gated in order by ftp() and MontaEstrutura, fills
' header and body tables against the same folder-plus-name path. Sair closes the form.
Imports Conexao
Imports Conexao.Util
Imports Almevik
Imports ProdutoEtiqueta

Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

    Private Sub Promocao()
        'Variaveis 

        Dim _dtPro As New DataTable
        Try


            _sTipo = String.Empty
            _sTipo = "M"

            'busca pelo codigo do fornecedor como campos, layout,ftp
            _oComando.CommandText = StringConexao.CamposFornecedor
            With _oComando.Parameters
                .Clear()
                ' _iRow must index an existing grid row; otherwise the exception lands in the
                ' catch and is shown as "Erro Preco".
                .AddWithValue("@CODFABRICANTE", FornecedorDataGridView.Rows(_iRow).Cells("CODIGO").Value)
                .AddWithValue("@FLAGARQUIVOFTP", _sTipo)
            End With

            ' Case-insensitive substring match of the supplier description against
            ' Cliente.Renvotra, recomputed on every call before any layout check.
            _bRenvotra = InStr(FornecedorDataGridView.Rows(_iRow).Cells("DESCRICAO").Value.toupper.Trim, Cliente.Renvotra.Trim.ToUpper) > 0
            If _oAdo.GenericReadSql(_dtPro, _oComando, "Promocao") Then
                ' No rows means no layout is configured for this supplier and flag, which the else
                ' branch reports.
                If _dtPro.Rows.Count > 0 Then
                    If ftp() Then
                        If MontaEstrutura(_dtPro) Then
                            If _dtCabecalho.Columns.Count > 0 Then
                                PreencheTable(_dtPro, _sPasta & _strFtp.sNomeArq, "C", _dtCabecalho)
                            End If
                            ' AndAlso skips CarregaProd() entirely when the body table has no
                            ' columns.
                            If _dtCorpo.Columns.Count > 0 AndAlso CarregaProd() Then
                                PreencheTable(_dtPro, _sPasta & _strFtp.sNomeArq, "P", _dtCorpo, True)
                            End If
                        End If
                    End If
                Else
                    MessageBox.Show(Me, "Não Existe Layout de Promoçao Configurado Para  " & FornecedorDataGridView.Rows(_iRow).Cells("DESCRICAO").Value & "!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Preco", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub Sair()
        Try
            Me.Close()

        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

End Class
