''' <summary>
''' Opens the automatic price change (menu Produto → Preço Automático). On a multi-store system the
''' stores to change are picked first (the screen saves into each of them); then the product
''' selection, whose filters become the screen's list (one query per filter row, as the screen
''' reads every result); leaving the selection opens the screen empty, for products typed one by one.
''' </summary>
Public Class Inicio

    Public Sub AbrirTela()
        Dim oForm As New FormPre002
        Dim oSel As New Sel001.FrmSel001
        Dim oPadrao As Almevik.ProPublicas.PadraoSelecao

        If Almevik.ProPublicas.bMultiloja Then
            oForm._frmLoja.ShowDialog()
            If oForm._frmLoja.bSair OrElse oForm._frmLoja.arrCodLojas.Count = 0 Then Exit Sub
        End If

        oSel.ShowDialog()
        If Not oSel.Sair Then
            If oSel.bTodos Then
                oPadrao = oSel.oSelecionado
                oPadrao.sStatus = "A"
                oForm._sSelecao = Almevik.StringConexao.Produto_Preco(oPadrao, sCodLoja, String.Empty)
            Else
                For Each oLinha As DataRow In oSel.dtSel.Rows
                    oPadrao = New Almevik.ProPublicas.PadraoSelecao
                    oPadrao.sEstDe = oLinha("ESTOQUE_DE").ToString.Replace(".", ",")
                    oPadrao.sEstAte = oLinha("ESTOQUE_ATE").ToString.Replace(".", ",")
                    oPadrao.dPrecode = Val(oLinha("PRECO_DE").ToString.Replace(",", "."))
                    oPadrao.dPrecoate = Val(oLinha("PRECO_ATE").ToString.Replace(",", "."))
                    oPadrao.sDescricaode = oLinha("DESCRICAO_DE").ToString
                    oPadrao.sDescricaoate = oLinha("DESCRICAO_ATE").ToString
                    oPadrao.sSubstancia = oLinha("COD_SUBSTANCIA").ToString
                    oPadrao.sFabricante = oLinha("COD_FABRICANTE").ToString
                    oPadrao.sLinha = oLinha("COD_LINHA").ToString
                    oPadrao.sAtributo1 = oLinha("COD_ATRIBUTO_1").ToString
                    oPadrao.sAtributo2 = oLinha("COD_ATRIBUTO_2").ToString
                    oPadrao.sCurvaqtd = oLinha("CURVA_ABCQ").ToString
                    oPadrao.sCurvavalor = oLinha("CURVA_ABCV").ToString
                    oPadrao.sKit = oLinha("FLAG_KIT").ToString
                    oPadrao.sTipo = oLinha("COD_TIPO_PRODUTO").ToString
                    oPadrao.sEndereco = oLinha("COD_ENDERECO_PRODUTO").ToString
                    oPadrao.sGrupo = oLinha("COD_GRUPO_PRODUTO").ToString
                    oPadrao.sClassificacao = oLinha("COD_CLASSIFICACAO").ToString
                    oPadrao.sDataprecode = oLinha("DTA_PRECODE").ToString
                    oPadrao.sDataprecoate = oLinha("DTA_PRECOATE").ToString
                    oPadrao.sStatus = If(oLinha("FLAG_STATUS").ToString = String.Empty, "A", oLinha("FLAG_STATUS").ToString)
                    oForm._sSelecao &= Almevik.StringConexao.Produto_Preco(oPadrao, sCodLoja, String.Empty) & vbCrLf
                Next
            End If
        End If

        oForm.ShowDialog()
    End Sub

End Class
