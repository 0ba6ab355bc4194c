' Checks form and database state: finding a product/CFOP row in the products grid, making sure a
' fiscal classification exists for an NCM (creating one when missing) while logging NCM mismatches
' in _dtNcm and _sProdNcm, finding titles already recorded for the store and _drFabricante, and
' opening a second SQL Server connection for _oComandoFiscal. Database calls share _oComando and
' _oAdo, so each CommandText is set right before its call. VerificaCfopI shows errors in a message
' box; the other methods wrap the message and rethrow it.
Imports Conexao
Imports Auxiliares
Imports Almevik.ProPublicas
Imports Almevik

Partial Public Class FormRecPen
    Inherits System.Windows.Forms.Form

#Region " Variables class dudes "

#End Region

#Region " Funtions dudes Row Products "

    ''' <summary>
    ''' Returns the index of the first grid row whose trimmed CODIGO and CFOP both match the
    ''' arguments, or -1 if none does. Passing iRow makes it skip that row, so it finds a duplicate
    ''' of the row being edited rather than the row itself.
    ''' </summary>
    Private Function VerificaCfopI(ByVal sCodProd As String, ByVal sCfop As String,
                             Optional iRow As Integer = -1) As Integer
        Dim bVeri As Boolean
        Dim iRetorno As Integer

        ' Any negative iRow, including the default -1, means no row is excluded.
        bVeri = iRow >= 0

        Try
            iRetorno = -1
            For iX = 0 To ProdutosDataGridView.Rows.Count - 1
                If bVeri Then
                    ' With iRow = 2 and matching rows at 2 and 5, row 2 is skipped and 5 is
                    ' returned.
                    If Trim(sCodProd) <> Trim(ProdutosDataGridView.Rows(iX).Cells("CODIGO").Value) OrElse
                       Trim(sCfop) <> Trim(ProdutosDataGridView.Rows(iX).Cells("CFOP").Value) OrElse
                       iRow = iX Then Continue For
                    iRetorno = iX
                    Exit For
                Else
                    If Trim(sCodProd) = Trim(ProdutosDataGridView.Rows(iX).Cells("CODIGO").Value) AndAlso
                       Trim(sCfop) = Trim(ProdutosDataGridView.Rows(iX).Cells("CFOP").Value) Then
                        iRetorno = iX
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            ' After an error the caller still gets the last value set, normally -1.
            MessageBox.Show(Me, ex.Message, "Erro VerificaCfop Integer", MessageBoxButtons.OK, MessageBoxIcon.Error,
                MessageBoxDefaultButton.Button1)
        End Try

        Return iRetorno
    End Function

    ''' <summary>
    ''' Returns a Boolean boxed as Object. With drProd, it fills an empty or "ZZ" COD_CLASSIFICACAO
    ''' from the NCM and writes it to the database. Without drProd, it returns the classification
    ''' code for the NCM through sCodClasFis. If no classification exists for the NCM, one is
    ''' inserted under a newly fetched code.
    ''' </summary>
    Private Function VerificaClassificacao(ByRef drProd As DataRow, ByVal sNcm As String,
                                           ByRef sCodClasFis As String) As Object
        Dim dtBuscar As DataTable = New DataTable
        Dim bNovoNcm As Boolean

        Try
            VerificaClassificacao = False

            sCodClasFis = String.Empty

            ' Logs each product whose stored classification differs from the note's NCM, once per
            ' product code. The leading ";" lets the first entry match: with _sProdNcm = "10;20;",
            ' the search runs on ";10;20;" for ";20;".
            If sNcm <> String.Empty AndAlso drProd IsNot Nothing AndAlso
                      drProd.Item("DSC_CLASSIFICACAO").ToString() <> sNcm AndAlso
                      String.Concat(";", _sProdNcm).IndexOf(String.Concat(";", drProd.Item("COD_PRODUTO").ToString().Trim(), ";")) < 0 Then

                ' Columns are created on first use, so the table can start empty.
                If _dtNcm.Columns.Count = 0 Then
                    With _dtNcm
                        .Columns.Add("COD_PRODUTO")
                        .Columns.Add("DSC_PRODUTO")
                        .Columns.Add("DSC_CLASSIFICACAO_CADASTRO")
                        .Columns.Add("DSC_CLASSIFICACAO_NOTA")
                    End With
                End If

                _dtNcm.Rows.Add(drProd.Item("COD_PRODUTO").ToString().Trim(), drProd.Item("DSC_PRODUTO").ToString().Trim(),
                        drProd.Item("DSC_CLASSIFICACAO").ToString(), sNcm)

                _sProdNcm &= String.Concat(drProd.Item("COD_PRODUTO").ToString().Trim(), ";")
            End If

            If drProd IsNot Nothing Then
                ' Products that already have a real classification are left unchanged, and the
                ' method ends up returning True.
                If drProd.Item("COD_CLASSIFICACAO").ToString() = String.Empty OrElse
                        drProd.Item("COD_CLASSIFICACAO").ToString() = "ZZ" Then

                    If sNcm <> String.Empty Then
                        dtBuscar = New DataTable
                        _oComando.CommandText = ClassComando.Classificacao(sNcm)
                        If _oAdo.GenericReadSql(dtBuscar, _oComando, "CLASSIFICACAO") AndAlso
                                  dtBuscar.Rows.Count > 0 Then
                            _oComando.CommandText = ClassComando.UpdateClassificacao(dtBuscar.Rows(0).Item("COD_CLASSIFICACAO").ToString(),
                                    drProd.Item("COD_PRODUTO").ToString())
                            ' If the update fails, the method leaves early and returns False,
                            ' skipping the creation block.
                            If Not _oAdo.GenericExecSqlNonQuery(_oComando) Then Exit Function

                            drProd.Item("COD_CLASSIFICACAO") = dtBuscar.Rows(0).Item("COD_CLASSIFICACAO").ToString()

                            VerificaClassificacao = True
                        Else
                            bNovoNcm = True
                        End If
                    End If
                End If
            Else
                ' No product row is given, so only a code is looked up and nothing is updated.
                If sNcm <> String.Empty Then
                    _oComando.CommandText = ClassComando.Classificacao(sNcm)
                    If _oAdo.GenericReadSql(dtBuscar, _oComando, "CLASSIFICACAO") AndAlso
                              dtBuscar.Rows.Count > 0 Then
                        sCodClasFis = dtBuscar.Rows(0).Item("COD_CLASSIFICACAO").ToString()
                        bNovoNcm = False
                    Else
                        bNovoNcm = True
                    End If
                End If
            End If

            ' The new classification takes its code from the CodClassfis query, is inserted with
            ' the NCM, and is then either linked to the product or returned through sCodClasFis.
            If bNovoNcm Then
                _oComando.CommandText = Almevik.StringConexao.CodClassfis()
                dtBuscar = New DataTable
                If _oAdo.GenericReadSql(dtBuscar, _oComando, "CLASSIFICACAO") AndAlso dtBuscar.Rows.Count > 0 Then
                    _oComando.CommandText = ClassComando.InsertClassificacao(dtBuscar.Rows(0).Item("CODIGO").ToString(), sNcm)
                    If _oAdo.GenericExecSqlNonQuery(_oComando) Then
                        VerificaClassificacao = True
                        ' True is already set once the insert succeeds, even if linking the
                        ' product then fails.
                        If drProd IsNot Nothing Then
                            _oComando.CommandText = ClassComando.UpdateClassificacao(dtBuscar.Rows(0).Item("CODIGO").ToString(),
                                    drProd.Item("COD_PRODUTO").ToString())
                            If _oAdo.GenericExecSqlNonQuery(_oComando) Then
                                drProd.Item("COD_CLASSIFICACAO") =
                                       dtBuscar.Rows(0).Item("CODIGO").ToString()
                            End If
                        Else
                            sCodClasFis = dtBuscar.Rows(0).Item("CODIGO").ToString()
                        End If
                    End If
                End If
            Else
                ' Also reached when nothing needed to be done, for example an empty NCM.
                VerificaClassificacao = True
            End If
        Catch ex As Exception
            Throw New Exception(String.Concat("Erro VerificaClassificacao", vbNewLine, ex.Message))
        End Try
    End Function

#End Region

#Region " FuntionsManipulação Duplicata dudes "

    ''' <summary>
    ''' Returns True if any filled title tab has a title already recorded for sCodLoja and the
    ''' current manufacturer. Those titles are returned in sDuplicata as a comma-terminated list,
    ''' such as "A,B,".
    ''' </summary>
    Private Function VerificaDuplicata(ByRef sDuplicata As String) As Boolean
        Dim sDup As Duplicata = New Duplicata
        Dim dtBuscaDup As DataTable = New DataTable

        Try
            VerificaDuplicata = False

            sDuplicata = String.Empty

            If DupTabControl.TabPages.Count > 0 Then
                For iX = 0 To DupTabControl.TabPages.Count - 1
                    ' Tabs with a zero or negative total or a blank title are ignored. The comma
                    ' in the total is turned into a point before it is converted.
                    If Convert.ToDecimal(DupTabControl.TabPages(iX).Controls("DtotalLabel").Text.Replace(",", ".")) <= 0 OrElse
                           Trim(DupTabControl.TabPages(iX).Controls("TituloTextBox").Text) = String.Empty Then
                        Continue For
                    End If

                    ' All fields are copied from the tab, but only sTitulo is used in the query
                    ' below.
                    sDup = New Duplicata

                    sDup.sTitulo = Trim(DupTabControl.TabPages(iX).Controls("TituloTextBox").Text)
                    sDup.iDuplicata = Val(DupTabControl.TabPages(iX).Controls("DuplicataTextBox").Text)
                    sDup.dValor = DupTabControl.TabPages(iX).Controls("DtotalLabel").Text
                    sDup.dDescTitulo = DupTabControl.TabPages(iX).Controls("DescontoTextBox").Text
                    sDup.sVencimento = _oData.CToS(DupTabControl.TabPages(iX).Controls("VenMaskedTextBox").Text)
                    sDup.sBanco = Trim(DupTabControl.TabPages(iX).Controls("BancoTextBox").Text)
                    sDup.sCnpjCpf = Trim(DupTabControl.TabPages(iX).Controls("CpfcnpjTextBox").Text)
                    sDup.sTBancario = Trim(DupTabControl.TabPages(iX).Controls("BancarioTextBox").Text)
                    sDup.sObservacao = Trim(DupTabControl.TabPages(iX).Controls("ObservacaoTextBox").Text)
                    sDup.sEmissao = _oData.CToS(DupTabControl.TabPages(iX).Controls("EmissaoTMaskedTextBox").Text)

                    dtBuscaDup = New DataTable

                    _oComando.CommandText = ClassComando.Duplicata(sDup.sTitulo, sCodLoja, _drFabricante.Item("COD_FABRICANTE").ToString())
                    If _oAdo.GenericReadSql(dtBuscaDup, _oComando, True) Then
                        If dtBuscaDup.Rows.Count > 0 Then
                            ' Two tabs with title "A" still give "A," and not "A,A,".
                            If String.Concat(",", sDuplicata).IndexOf(String.Concat(",", sDup.sTitulo, ",")) < 0 Then
                                sDuplicata &= String.Concat(sDup.sTitulo, ",")
                            End If

                            VerificaDuplicata = True
                        End If
                    Else
                        ' A failed read stops the loop and returns whatever result was set so far,
                        ' which may already be True.
                        Exit Function
                    End If
                Next
            End If

        Catch ex As Exception
            Throw New Exception(String.Concat("Erro VerificaDuplicata", vbNewLine, ex.Message))
        End Try
    End Function

#End Region

#Region "Functions Manipulação Fiscal "

    ''' <summary>
    ''' Returns True only when the company row is set up for a fiscal database (FLG_FISCAL "B" with
    ''' server, database, user and password all filled) and the connection opens. The connection is
    ''' then given to _oComandoFiscal and left open.
    ''' </summary>
    Private Function VerificaFiscal() As Boolean
        Dim sUsuario As String, sSenha As String

        Dim adoConexao As New SqlClient.SqlConnection

        Try
            VerificaFiscal = False

            If Auxiliares.Publicas.drEmpresa IsNot Nothing AndAlso Auxiliares.Publicas.drEmpresa.Item("FLG_FISCAL").ToString() = "B" AndAlso
                      Auxiliares.Publicas.drEmpresa.Item("NRO_IP").ToString().Trim() <> String.Empty AndAlso
                      Auxiliares.Publicas.drEmpresa.Item("DSC_BANCO").ToString().Trim() <> String.Empty AndAlso
                      Auxiliares.Publicas.drEmpresa.Item("DSC_USUARIO").ToString().Trim() <> String.Empty AndAlso
                      Auxiliares.Publicas.drEmpresa.Item("PWD_BANCO").ToString().Trim() <> String.Empty Then

                sUsuario = Auxiliares.Publicas.drEmpresa.Item("DSC_USUARIO").ToString().Trim()
                ' The user name is trimmed and the password is not, so spaces in the password are
                ' kept.
                sSenha = Auxiliares.Publicas.drEmpresa.Item("PWD_BANCO").ToString()

                adoConexao.ConnectionString = String.Concat("Data Source=", Auxiliares.Publicas.drEmpresa.Item("NRO_IP").ToString().Trim(), ";",
                          "Initial Catalog=", Auxiliares.Publicas.drEmpresa.Item("DSC_BANCO").ToString().Trim(), ";",
                          "User Id=", sUsuario, ";",
                          "Password=", sSenha, ";")

                adoConexao.Open()

                ' State is a ConnectionState value; Closed is 0 and Open is nonzero, so only an
                ' opened connection counts as True.
                If adoConexao.State Then
                    _oComandoFiscal.Connection = adoConexao

                    VerificaFiscal = True
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaFiscal" & vbNewLine & ex.Message)
        End Try
    End Function

#End Region

End Class
