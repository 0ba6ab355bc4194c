Imports Almevik
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The settings screen's "Grupo de Produtos" link for WSConvenio (PBM "B"), against the service stand-in
    ''' (stubs/WSConvenio) that the store's settings point at.
    ''' </summary>
    Public Class ConfigPBMGruposTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oServico As Process

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' The delete comes before the insert so that a leftover "B" row cannot collide with
            ' it. The LIKE on the upper-cased section clears every section starting with
            ' WSCONVENIO, whatever its casing.
            oLoja.Executa("DELETE FROM TB_PBM WHERE COD_PBM = 'B' " &
                          "INSERT INTO TB_PBM (COD_PBM, DSC_PBM, STATUS_PBM, DTA_ULT_ALTERACAO) VALUES ('B', 'CONVENIO WS', 'A', GETDATE()) DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'WSCONVENIO%'")
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            ' The second argument pairs the same access code and password that the loop below
            ' saves for the store.
            oServico = P021Banco.StandIn.Iniciar("WSConvenio", iPorta & " LOJA01:segredo")
            ' Each pair is key then value, written with mode "W" into the store's WSConvenio
            ' section over the SgdAuxiliar connection.
            For Each aValor As String() In {({"URL", "http://127.0.0.1:" & iPorta & "/"}), ({"Publicacao WS", "wsconvenio.asmx"}), ({"Codigo Acesso", "LOJA01"}), ({"Senha Acesso", "segredo"})}
                ProPublicas.Configuracao(Nothing, "WSConvenio", aValor(0), aValor(1), ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                oServico.Kill()
                oServico.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            ' The "B" row is left in place but set inactive, and the sections the constructor
            ' wrote are removed.
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'I' WHERE COD_PBM = 'B' DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'WSCONVENIO%'")
            oLoja.Dispose()
        End Sub

        ''' <summary>In edit mode the link is drawn inside the screen, on top at its place, and a click on its text through the display opens the groups screen.</summary>
        <Fact>
        Public Sub LinkGrupoDeProdutosAbreOsGruposNaEdicao()
            Dim lsGrupos As New List(Of String)
            ' An empty terminal opens the screen for the store rather than for one terminal.
            CfgPbmPublic._sTerminal = ""
            Using oForm As New FormConfigPBM
                P043.Passos.Executar(Sub() oForm.ShowDialog(),
                    Function(f)
                        ' Waits for view mode (combo filled and enabled), then selects "B"; F12
                        ' enters edit mode.
                        Dim cbPbm = P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox")
                        If cbPbm.Items.Count = 0 OrElse Not cbPbm.Enabled Then Return False
                        cbPbm.SelectedValue = "B"
                        P043.Passos.Clica(f, "F12Button")
                        Return True
                    End Function,
                    Function(f)
                        ' A disabled PBM combo marks edit mode; until then this step keeps
                        ' waiting.
                        If P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        Dim oLink = P043.Passos.Controle(Of LinkLabel)(f, "llbl001")
                        ' The link text's size is measured with the label's own font and placed at
                        ' the label's origin. It is used both to check that the text fits and to
                        ' aim the click.
                        Dim oTexto As New Drawing.Rectangle(Drawing.Point.Empty, TextRenderer.MeasureText(oLink.Text, oLink.Font))
                        Assert.True(oLink.Visible AndAlso oLink.Enabled)
                        Assert.True(f.ClientRectangle.Contains(oLink.Bounds) AndAlso oLink.ClientRectangle.Contains(oTexto))
                        ' Example: a link at Left 10, Top 200 whose text measures 120×15 is
                        ' hit-tested at (70, 207). The assertion fails if any other control covers
                        ' that point.
                        Assert.Same(oLink, f.GetChildAtPoint(New Drawing.Point(oLink.Left + oTexto.Width \ 2, oLink.Top + oTexto.Height \ 2)))
                        ' Clicked once the step has returned, as the groups screen opens modal from the click.
                        f.BeginInvoke(New Action(Sub() Teclado.Clica(oLink, oTexto)))
                        Return True
                    End Function,
                    Function(f)
                        ' Waits for the groups screen that the link's click opens.
                        If Not TypeOf f Is FormMObterGruposProd Then Return False
                        ' The names come from the combo column's data source, cast to an array of
                        ' GRUPO records, so they are the options offered rather than the grid's
                        ' rows.
                        lsGrupos.AddRange(CType(CType(P043.Passos.Controle(Of DataGridView)(f, "dgvGrupos").Columns("cmbGrupoProduto"), DataGridViewComboBoxColumn).DataSource, M_OBTER_GRUPOS_PROD_RET.GRUPO()).Select(Function(g) g.DESCRICAO))
                        P043.Passos.Clica(f, "F9Button")
                        Return True
                    End Function,
                    Function(f)
                        ' Back in edit mode once the link's click has ended; F9 leaves it, and F9 again the screen.
                        If Not TypeOf f Is FormConfigPBM OrElse Not P043.Passos.Controle(Of LinkLabel)(f, "llbl001").Enabled Then Return False
                        P043.Passos.Clica(f, "F9Button")
                        Return True
                    End Function,
                    Function(f)
                        If Not P043.Passos.Controle(Of ComboBox)(f, "PBMComboBox").Enabled Then Return False
                        P043.Passos.Clica(f, "F9Button")
                        Return True
                    End Function)
            End Using
            ' Assert.Equal compares element by element, so the groups must arrive in this exact
            ' order.
            Assert.Equal({"GENERICOS", "REFERENCIA", "PERFUMARIA"}, lsGrupos)
        End Sub

    End Class

End Namespace
