' Checks that the converter carries legacy DBF registers into the SQL database: customers, bank
' accounts, purchase invoices and fiscal classes. Each test deletes its target rows, writes input
' tables with Dbf.Grava into sDbf or sPasta, calls Converte and reads the result back with Le. The
' returned log is the assertion message, so a failed check prints it.
Imports System.IO
Imports Auxiliares.Publicas
Imports Tests.P043
Imports Xunit

Namespace P019

    ''' <summary>The converter's registers (customers, fiscal classes) as the screen sends them.</summary>
    Partial Public Class CnvSqlTests

        <Fact>
        Public Sub ClienteComCepFormatadoECelularEntraComDddDeDoisDigitos()
            ' Only customer C02 is removed, so the read-back sees just the row this run inserts.
            Executa("DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = 'C02'")
            ' The CEP as the legacy register keeps it, with its hyphen; the mobile with its area code.
            Dbf.Grava(Path.Combine(sDbf, "CLIBAS.dbf"), {"CD_CLI,C,7", "ST_REG,C,1", "DS_RAZSC,C,50", "CD_UF,C,2", "NR_CEP,C,10"}, {"    C02", "A", "JOSE SOUZA", "SP", "01310-100"})
            ' CD_CLI carries "    C02" with its own leading spaces, seven wide, the same key as in
            ' CLIBAS.
            Dbf.Grava(Path.Combine(sDbf, "CLIDET.dbf"), {"ST_REG,C,1", "CD_CLI,C,7", "NR_CGCPF,C,14", "NR_FONE,C,15"}, {"A", "    C02", "98765432100", "(11)98765-4321"})
            sDataConversao = "01/01/2024"
            Dim sLog As String = Converte({7})
            Assert.False(sLog.Contains("CLIENTE"), sLog)
            ' The CEP "01310-100" must come back as 01310100. The number "(11)98765-4321" must
            ' split into DDD 11 and the nine digits 987654321, with punctuation dropped.
            Assert.Equal({"01310100|11|987654321"}, Le("SELECT NRO_CEP, NRO_DDD, NRO_FONE FROM TB_CLIENTE WHERE COD_CLIENTE = 'C02'").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1) & "|" & r(2)).ToArray)
        End Sub

        <Fact>
        Public Sub ContaDoBancoGuardaOTelefoneEOFaxComDdd()
            Executa("DELETE FROM TB_DADOS_BANCO")
            Dbf.Grava(Path.Combine(sDbf, "TABADM.dbf"), {"CD_BCO,C,4", "DS_ADM,C,30", "ST_REG,C,1"}, {"0341", "ITAU", "A"})
            ' The accounts are one of the daily files; the fields keep their padding, the fax typed after two spaces.
            Dbf.Grava(Path.Combine(sPasta, "TABCTBCO.dbf"), {"CD_BCO,C,4", "NR_AGEN,C,6", "NR_CTA,C,10", "NR_FONE,C,15", "NR_FAX,C,15", "ST_REG,C,1", "VL_SLD,N,12,2", "NR_DIAS,N,3", "VL_INI,N,12,2", "DT_INI,C,8"},
                      {"0341", "1234", "98765", "01133334444", "  01133335555", "A", "0", "0", "0", "20240101"})
            Converte({24})
            ' Bank "0341" comes back as 341, and "01133334444" splits into DDD 011 and 33334444.
            ' The fax, once its leading spaces are dropped, splits into 011 and 33335555.
            Assert.Equal({"341|011|33334444|011|33335555"}, Le("SELECT COD_BANCO, NRO_DDD, NRO_TELEFONE, NRO_DDD_FAX, NRO_FAX FROM TB_DADOS_BANCO WHERE NRO_CONTA = '98765'").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1) & "|" & r(2) & "|" & r(3) & "|" & r(4)).ToArray)
        End Sub

        <Fact>
        Public Sub CompraComTransportadoraEntraComAUfEODescontoDoItem()
            ' Both statements run in one batch and clear every invoice and movement item, so the
            ' asserts see only invoice 555.
            Executa("DELETE FROM TB_NOTA DELETE FROM TB_ITENS_MOVIMENTACAO")
            ' The day's invoice files (10/03/2024, the 70th day) in the DBF folder; the invoices of every
            ' day in the program's folder. The item takes 10% off 50.
            Dim N As Func(Of String, String) = Function(s) s & ",N,12,2"
            ' The two day files share CFOP 1102 and number 555, which tie the item row to its
            ' invoice row.
            Dbf.Grava(Path.Combine(sDbf, "ntfc0001.070"), {"NTF_CFOP,C,4", "NTF_CGC,C,14", "NTF_DAT,C,8", "NTF_NRO,C,9", "NTF_UF,C,2", N("NTF_ICM")}, {"1102", "11222333000181", "20240310", "555", "SP", "8.1"})
            ' The item has VLP 50, DSC 10 and VLPL 45, so 50 less 10% gives the 45 net and a
            ' discount of 5.
            Dbf.Grava(Path.Combine(sDbf, "ntfd0001.070"), {"NTF_CFOP,C,4", "NTF_NRO,C,9", "NTF_PRD,C,13", "NTF_TRB,C,4", N("NTF_BAS"), N("NTF_DSC"), N("NTF_IPI"), N("NTF_QTD"), N("NTF_SUB"), N("NTF_VLICM"), N("NTF_VLP"), N("NTF_VLPL")},
                      {"1102", "555", "100", "18", "45", "10", "0", "1", "0", "8.1", "50", "45"})
            ' DT_EMIS is declared D, but Grava only writes that type letter and pads "20240310" as
            ' text.
            Dbf.Grava(Path.Combine(sPasta, "DB_NOTAS.dbf"), {"DT_EMIS,D,8", "NR_NOTA,C,9", "ST_REG,C,1", "CD_UF,C,2", "TR_ENDER,C,40", N("QT_ITENS"), N("VL_BRT"), N("VL_DSC"), N("VL_LIQ"), N("QT_PRD"),
                                                        N("VL_FRET"), N("VL_SEGU"), N("VL_DESP"), N("TR_QTDE"), N("TR_PBRUT"), N("TR_PLIQ")},
                      {"20240310", "555", "E", "SP", "RUA DAS FLORES 100", "1", "50", "5", "45", "1", "0", "0", "0", "1", "2", "2"})
            ' sCompras names the same day as the .070 extension and the 20240310 fields.
            sCompras = "10/03/2024"
            Dim sLog As String = Converte({50})
            Assert.False(sLog.Contains("Compra 555"), sLog)
            Assert.Equal({"555|SP"}, Le("SELECT NRO_NOTA, UF_ENDERECO FROM TB_NOTA").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)).ToArray)
            Assert.Equal({"100|5"}, Le("SELECT COD_PRODUTO, VLR_DESC_TOTAL FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '555'").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & CDec(r(1)).ToString("0.##")).ToArray)
        End Sub

        <Fact>
        Public Sub ClasseSemProdutosTomaOCfopDoIniEGravaAsAliquotasDePisECofins()
            ' Only the class 07 rows and the code 51 rows are removed, so the PIS and COFINS codes
            ' must be created by this run.
            Executa("DELETE FROM TB_OPERACAO_FISCAL WHERE COD_CLASSIFICACAO = '07' DELETE FROM TB_PIS WHERE COD_PIS = '51' DELETE FROM TB_COFINS WHERE COD_COFINS = '51'")
            ' The store's CFOP for classes that no product of prdest.dbf uses.
            objINI.VarInis("Tributacao", "Cfop", "5405", Path.Combine(sPasta, "cnvsql.ini"), "W")
            ' The CFOP comes in with the store's CFOPs; the sale class's PIS (1,65%) and COFINS (7,6%)
            ' codes are not in the database yet.
            Dbf.Grava(Path.Combine(sDbf, "TABDIV.dbf"), {"CD_TAB,C,10", "TP_TAB,C,5", "DS_TAB,C,30", "CD_AUX1,C,10", "CD_AUX2,C,20"},
                      {"cd_cfop", "5405", "VENDA ST", "", ""}, {"cd_clasfis", "07", "GENERICO", "", "S;51/0165;51/0760"})
            ' In CD_AUX2 "S;51/0165;51/0760", the asserts below expect 0165 read as 1.65 and 0760
            ' as 7.60, both stored with flag S.
            Dim sLog As String = Converte({5, 6})
            Assert.False(sLog.Contains("CLASFIS"), sLog)
            ' Class 07 of store 0001 must point, through IDE_CFOP, at CFOP 5405 and at PIS and
            ' COFINS code 51.
            Assert.Equal({"5405|51|51"}, Le("SELECT C.COD_CFOP, O.COD_PIS, O.COD_COFINS FROM TB_OPERACAO_FISCAL O INNER JOIN TB_CFOP C ON C.IDE_CFOP = O.IDE_CFOP WHERE O.COD_CLASSIFICACAO = '07' AND O.COD_LOJA = '0001'").Rows.Cast(Of DataRow).
                         Select(Function(r) r(0) & "|" & r(1) & "|" & r(2)).ToArray)
            Assert.Equal(1.65D, CDec(Le("SELECT PER_PIS FROM TB_PIS WHERE COD_PIS = '51' AND FLAG_PIS = 'S'").Rows(0)(0)))
            Assert.Equal(7.6D, CDec(Le("SELECT PER_COFINS FROM TB_COFINS WHERE COD_COFINS = '51' AND FLAG_COFINS = 'S'").Rows(0)(0)))
        End Sub

    End Class

End Namespace
