' Checks how the converter brings one day's sales into the database. Each test clears the sales
' tables, sets sVendas and writes the day's cash, sale and item files plus the product and class
' tables. It then calls Converte({48}) and compares the stored items ordered by IDE_SEQFIS. Sale
' 123 appears as "123" in the cash file and as "    123", seven wide, in the sale and item files.
Imports System.IO
Imports Xunit

Namespace P019

    Partial Public Class CnvSqlTests

        <Fact>
        Public Sub ItensDaVendaLevamOCfopDaSuaClasseEOEstoqueDoSeuProduto()
            ' The seeded stock of 7 and 9 differs from the 5 in PRDESTD. The asserted 7 and 9
            ' therefore show that the prior stock is read from TB_PRODUTO_ESTOQUE, and product 200
            ' gets no row.
            Executa("DELETE FROM TB_VENDAS DELETE FROM TB_ITENS_MOVIMENTACAO DELETE FROM TB_PAGAMENTOS DELETE FROM TB_NOTA DELETE FROM TB_DADOS_VENDAS " &
                    "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('1100', '100') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE) VALUES ('1100', '0001', 7) " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE) VALUES ('100', '0001', 9)")
            ' sVendas names the day that the .070 extension of the sale files stands for.
            sVendas = "10/03/2024"
            ' The cash entry's NR_DOC "123" and type DN match the sale's number and its TP_PGT.
            Dbf.Grava(Path.Combine(sPasta, "CXME0001.070"), {"CD_USER,C,20", "NR_DOC,C,20", "ST_REG,C,1", "TP_MVCX,C,1", "TP_OPCX,C,2", "VL_MVCX,N,15,2", "DS_HIST,C,10", "HR_STAMP,C,6"},
                      {"CX1", "123", "A", "E", "DN", "30", "VENDA", ""})
            Dbf.Grava(Path.Combine(sPasta, "VDAE0001.070"), {"NR_VDA,C,7", "DT_EMIS,D,8", "HR_MOV,C,8", "CD_USER2,C,20", "ST_REG,C,1", "TP_PGT,C,2", "VL_DSCCX,N,10", "PC_DSCF,N,6", "CD_MAQ,N,3", "NR_CGCPF,C,14", "ID_ACUCLI,C,1"},
                      {"    123", "20240310", "10:15:00", "CX1", "Q", "DN", "0", "0", "1", "", "1"})
            ' One sale of product 1100, then of product 100, whose code ends the first one's, and of
            ' product 200, which has no stock row that day.
            Dbf.Grava(Path.Combine(sPasta, "VDRE0001.070"), {"NR_VDA,C,7", "CD_PRD,C,13", "ID_SEQFIS,N,3", "CD_USER,C,20", "ST_REG,C,1", "VL_VDA,N,10,2", "VL_LIQ,N,10,2", "QT_ATEN,N,8,3"},
                      {"    123", "1100", "1", "V1", "Q", "20", "20", "1"}, {"    123", "100", "2", "V1", "Q", "10", "10", "1"}, {"    123", "200", "3", "V1", "Q", "5", "5", "1"})
            ' PRDESTD holds codes right-aligned to 13, while VDRE holds "1100" and "100"
            ' left-aligned, and the test expects both forms to match.
            Dbf.Grava(Path.Combine(sPasta, "PRDESTD.070"), {"CD_PRD,C,13", "QT_EST,N,8", "QT_PEND,N,8"}, {"         1100", "5", "0"}, {"          100", "5", "0"})
            Dbf.Grava(Path.Combine(sDbf, "PRDBAS.dbf"), {"ST_REG,C,1", "CD_PRD,C,13", "DS_PRD,C,30", "PC_MARK,N,6", "CD_CLASFIS,C,5"},
                      {"A", "         1100", "DIPIRONA", "0", "01"}, {"A", "          100", "PERFUME", "0", "02"}, {"A", "          200", "SABONETE", "0", "01"})
            ' Class 01 lists 5102/5405 and class 02 lists 5405/5102. The asserts expect the first
            ' CFOP of each: 5102 for 1100 and 5405 for 100.
            Dbf.Grava(Path.Combine(sDbf, "TABDIV.dbf"), {"CD_TAB,C,10", "TP_TAB,C,5", "DS_TAB,C,30", "CD_AUX1,C,10", "CD_AUX2,C,20"},
                      {"cd_clasfis", "01", "MEDICAMENTO", "5102/5405", "S;01;02"}, {"cd_clasfis", "02", "PERFUMARIA", "5405/5102", "S;01;02"})
            Dim sLog As String = Converte({48})
            Assert.False(sLog.Contains("Venda = 123"), sLog)
            ' Each item takes the CFOP of its own class, and the stock of its own product before the sale.
            ' Product 200, with no stock row, goes in as a product not found, and the sale with it.
            Assert.Equal({"1100|5102|7|DIPIRONA", "100|5405|9|PERFUME", "200||0|PRODUTO NAO ENCONTRADO"}, Le("SELECT COD_PRODUTO, NRO_CFOP, QTD_ESTOQUE_ANTERIOR, DSC_PRODUTO FROM TB_ITENS_MOVIMENTACAO ORDER BY IDE_SEQFIS").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0).ToString.Trim & "|" & r(1) & "|" & CDec(r(2)).ToString("0.###") & "|" & r(3)).ToArray)
        End Sub


        <Fact>
        Public Sub ComponenteDeKitSemFatorDeEmbalagemEntraComAVenda()
            ' The store breaks kits down into their components, as its FLG_KIT defaults to.
            Executa("DELETE FROM TB_VENDAS DELETE FROM TB_ITENS_MOVIMENTACAO DELETE FROM TB_PAGAMENTOS DELETE FROM TB_NOTA DELETE FROM TB_DADOS_VENDAS")
            ' This test clears no stock rows, and it asserts no prior-stock values.
            sVendas = "10/03/2024"
            Dbf.Grava(Path.Combine(sPasta, "CXME0001.070"), {"CD_USER,C,20", "NR_DOC,C,20", "ST_REG,C,1", "TP_MVCX,C,1", "TP_OPCX,C,2", "VL_MVCX,N,15,2", "DS_HIST,C,10", "HR_STAMP,C,6"},
                      {"CX1", "123", "A", "E", "DN", "10", "VENDA", ""})
            Dbf.Grava(Path.Combine(sPasta, "VDAE0001.070"), {"NR_VDA,C,7", "DT_EMIS,D,8", "HR_MOV,C,8", "CD_USER2,C,20", "ST_REG,C,1", "TP_PGT,C,2", "VL_DSCCX,N,10", "PC_DSCF,N,6", "CD_MAQ,N,3", "NR_CGCPF,C,14", "ID_ACUCLI,C,1"},
                      {"    123", "20240310", "10:15:00", "CX1", "Q", "DN", "0", "0", "1", "", "1"})
            Dbf.Grava(Path.Combine(sPasta, "VDRE0001.070"), {"NR_VDA,C,7", "CD_PRD,C,13", "ID_SEQFIS,N,3", "CD_USER,C,20", "ST_REG,C,1", "VL_VDA,N,10,2", "VL_LIQ,N,10,2", "QT_ATEN,N,8,3"},
                      {"    123", "500", "1", "V1", "Q", "10", "10", "1"})
            ' This PRDESTD adds VL_PMU: 10 for kit 500 and 12 for component 600, the VLR_PMU
            ' values asserted below.
            Dbf.Grava(Path.Combine(sPasta, "PRDESTD.070"), {"CD_PRD,C,13", "QT_EST,N,8", "QT_PEND,N,8", "VL_IPI,N,8,2", "VL_PMU,N,10,2"},
                      {"          500", "5", "0", "0", "10"}, {"          600", "8", "0", "0", "12"})
            ' Kit 500 holds two of product 600, whose packaging factor is blank.
            Dbf.Grava(Path.Combine(sPasta, "PRDKIT.DBF"), {"CD_PRD,C,13", "CD_KIT,C,13", "QT_PED,N,8,3"}, {"          500", "600", "2"})
            ' Product 600's PC_CNVCP is blank, which Grava writes as eight spaces, and the
            ' asserted QTD_EMBALAGEM of 1 follows from that blank.
            Dbf.Grava(Path.Combine(sDbf, "PRDBAS.dbf"), {"ST_REG,C,1", "CD_PRD,C,13", "DS_PRD,C,30", "PC_MARK,N,6", "CD_CLASFIS,C,5", "ID_KIT,C,1", "PC_CNVCP,N,8", "VL_CPA,N,10", "VL_PRCAT,N,10"},
                      {"A", "          500", "KIT", "0", "", "S", "1", "6", "10"}, {"A", "          600", "SABONETE", "0", "", "N", "", "3", "5"})
            Dim sLog As String = Converte({48})
            ' Component 600 is expected as IDE_SEQFIS -1 with quantity 2, one kit times the PRDKIT
            ' 2, sorted ahead of kit 500 as item 1.
            Assert.False(sLog.Contains("Venda = 123"), sLog)
            ' A blank factor counts as one unit, and the average cost stays whole.
            Assert.Equal({"-1|600|2|1|12", "1|500|1|1|10"}, Le("SELECT IDE_SEQFIS, COD_PRODUTO, QTD_PEDIDO, QTD_EMBALAGEM, VLR_PMU FROM TB_ITENS_MOVIMENTACAO ORDER BY IDE_SEQFIS").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1) & "|" & CDec(r(2)).ToString("0.###") & "|" & CDec(r(3)).ToString("0.###") & "|" & CDec(r(4)).ToString("0.##")).ToArray)
        End Sub

    End Class

End Namespace
