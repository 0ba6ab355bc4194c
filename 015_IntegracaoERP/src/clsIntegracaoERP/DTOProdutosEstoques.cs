/*
 * Builds an upsert for TB_PRODUTO_ESTOQUE, one row per product and store, and fills its
 * placeholders from the fields. A new pair gets every field inserted. An existing pair gets only
 * sale and purchase value, package quantity, stock quantity, change date, margin, status and
 * control flag updated, so other columns keep what was first inserted. The caller sets the fields
 * before SQL_AddParametrosEmLote runs, and its names must match the placeholders in
 * SQL_InsertUpdate.
 */
using System;
using Auxiliares;
namespace clsIntegracaoERP
{
	/// <summary>
	/// Holds one stock row's values for a product in a store, with a public field per column and
	/// constructor defaults.
	/// </summary>
	public class DTOProdutosEstoques
	{
		/// <summary>
		/// COD_PRODUTO and COD_LOJA together form the key that both SQL branches match on.
		/// </summary>
		public string COD_PRODUTO;
		public string COD_LOJA;
		public DateTime? DTA_COMPRA;
		public DateTime? DTA_ATUAL;
		public DateTime? DTA_VALIDADE;
		public string FLAG_MAXIMO;
		public decimal PORCENTO_DESCONTO;
		public decimal DESCONTO_MAXIMO;
		public decimal VALOR_PRECO_ANTERIOR;
		public decimal VALOR_VENDA;
		public decimal VALOR_DESCONTO_1;
		public decimal VALOR_COMPRA;
		public string COD_ENDERECO_PRODUTO;
		public string CURVA_ABCQ;
		public string CURVA_ABCV;
		public string CURVA_RANKQ;
		public string CURVA_RANKV;
		public DateTime? DTA_ESTOQUE_ZERADO;
		public DateTime? DTA_ULTIMA_COMPRA;
		public DateTime? DTA_ULTIMA_ENTRADA;
		public DateTime? DTA_ULTIMA_VENDA;
		/// <summary>
		/// Nullable fields stay null when nothing is assigned. The non-nullable decimals start at 0
		/// and are passed as 0 if never set.
		/// </summary>
		public decimal? TRIBUTACAO;
		public string FLAG_ENDERECO;
		public decimal QTA_DEMANDA_CALCULADA;
		public decimal QTA_DEMANDA_INFORMADA;
		public decimal? QTA_EMPE;
		public decimal? QTA_FALTA;
		public decimal QTA_ESTOQUE;
		public decimal QTA_ESTOQUE_MINIMO;
		public decimal? QTA_PENDENTE;
		public decimal VALOR_PMU;
		public string COD_LOTE;
		public string FLAG_ETIQUETA;
		public DateTime? DTA_ALTERACAO_VALOR;
		/// <summary>
		/// A string, unlike the DateTime? dates, because its default is the SQL text getdate()
		/// rather than a date value.
		/// </summary>
		public string DTA_ULT_ALTERACAO;
		public decimal QTA_EMBALAGEM;
		public decimal PER_MARGEM;
		public decimal PER_CONVERSOR;
		public string STATUS_PRODUTO;
		public string FLAG_CONTROLE;
		public string FLG_MARGEM;
		public string FLG_CONCILIACAO;
		public string FLG_EXCLUSAO;
		public string FLAG_KIT;
		public decimal? QTD_CONCILIACAO;
		public string COD_SITUACAO;
		public string COD_TRIBUTACAO;
		public decimal? VALOR_IPI;
		public decimal? PER_SITUACAO;
		
		/// <summary>
		/// Defaults for new rows: package quantity and converter 1, status 'A', label, control and
		/// kit flags 'N', ABC curves 'D' and ranks '999999'. The update branch also writes
		/// QTA_EMBALAGEM, STATUS_PRODUTO and FLAG_CONTROLE. An update with untouched fields
		/// therefore resets those three to these defaults, and sets VALOR_VENDA, VALOR_COMPRA,
		/// QTA_ESTOQUE and PER_MARGEM to 0.
		/// </summary>
		public DTOProdutosEstoques()
		{
			DTA_ULT_ALTERACAO = "getdate()";
			QTA_EMBALAGEM = 1;
			STATUS_PRODUTO = "A";
			PER_CONVERSOR = 1;
			FLAG_ETIQUETA = "N";
			FLAG_CONTROLE = "N";
			FLAG_KIT = "N";
			// The 'D' curves and '999999' ranks are written only by the insert branch; the update
			// never changes them.
			CURVA_ABCQ = "D";
			CURVA_ABCV = "D";
			CURVA_RANKQ = "999999";
			CURVA_RANKV = "999999";
		}
		
		public string SQL_InsertUpdate()
		{
			string sSQL = "";
			
			// Existence is checked on store and product only, so differences in any other field
			// never create a second row.
			sSQL += @" if ( 
       not exists(select top 1 1 from TB_PRODUTO_ESTOQUE 
          where 
    COD_LOJA = @CODLOJA and 
    COD_PRODUTO = @CODPRODUTO 
       ) 
     )
 begin 
";
			// The column list and the values list pair up by position. Adding a column means
			// adding its placeholder at the same place in both lists and a matching Parametro call
			// below.
			sSQL += @" insert into 
       TB_PRODUTO_ESTOQUE 
       ( 
          COD_PRODUTO, 
          COD_LOJA, 
          DTA_COMPRA, 
          DTA_ATUAL, 
          DTA_VALIDADE, 
          FLAG_MAXIMO, 
          PORCENTO_DESCONTO, 
          DESCONTO_MAXIMO, 
          VALOR_PRECO_ANTERIOR, 
          VALOR_VENDA, 
          VALOR_DESCONTO_1, 
          VALOR_COMPRA, 
          COD_ENDERECO_PRODUTO, 
          CURVA_ABCQ, 
          CURVA_ABCV, 
          CURVA_RANKQ, 
          CURVA_RANKV, 
          DTA_ESTOQUE_ZERADO, 
          DTA_ULTIMA_COMPRA, 
          DTA_ULTIMA_ENTRADA, 
          DTA_ULTIMA_VENDA, 
          TRIBUTACAO, 
          FLAG_ENDERECO, 
          QTA_DEMANDA_CALCULADA, 
          QTA_DEMANDA_INFORMADA, 
          QTA_EMPE, 
          QTA_FALTA, 
          QTA_ESTOQUE, 
          QTA_ESTOQUE_MINIMO, 
          QTA_PENDENTE, 
          VALOR_PMU, 
          COD_LOTE, 
          FLAG_ETIQUETA, 
          DTA_ALTERACAO_VALOR, 
          DTA_ULT_ALTERACAO, 
          QTA_EMBALAGEM, 
          PER_MARGEM, 
          PER_CONVERSOR, 
          STATUS_PRODUTO, 
          FLAG_CONTROLE, 
          FLG_MARGEM, 
          FLG_CONCILIACAO, 
          FLG_EXCLUSAO, 
          FLAG_KIT, 
          QTD_CONCILIACAO, 
          COD_SITUACAO, 
          COD_TRIBUTACAO, 
          VALOR_IPI, 
          PER_SITUACAO 
       ) 
    values 
       (
          @CODPRODUTO, 
          @CODLOJA, 
          @DTACOMPRA, 
          @DTAATUAL, 
          @DTAVALIDADE, 
          @FLAGMAXIMO, 
          @PORCENTODESCONTO, 
          @DESCONTOMAXIMO, 
          @VALORPRECOANTERIOR, 
          @VALORVENDA, 
          @VALORDESCONTO1, 
          @VALORCOMPRA, 
          @CODENDERECOPRODUTO, 
          @CURVAABCQ, 
          @CURVAABCV, 
          @CURVARANKQ, 
          @CURVARANKV, 
          @DTAESTOQUEZERADO, 
          @DTAULTIMACOMPRA, 
          @DTAULTIMAENTRADA, 
          @DTAULTIMAVENDA, 
          @TRIBUTACAO, 
          @FLAGENDERECO, 
          @QTADEMANDACALCULADA, 
          @QTADEMANDAINFORMADA, 
          @QTAEMPE, 
          @QTAFALTA, 
          @QTAESTOQUE, 
          @QTAESTMINIMO, 
          @QTAPENDENTE, 
          @VALORPMU, 
          @CODLOTE, 
          @FLAGETIQUETA, 
          @DTAALTERACAOVALOR, 
          @DTAULTALTERACAO, 
          @QTAEMBALAGEM, 
          @PERMARGEM, 
          @PERCONVERSOR, 
          @STATUSPRODUTO, 
          @FLAGCONTROLE, 
          @FLGMARGEM, 
          @FLGCONCILIACAO, 
          @FLGEXCLUSAO, 
          @FLAGKIT, 
          @QTDCONCILIACAO, 
          @CODSITUACAO, 
          @CODTRIBUTACAO, 
          @VALORIPI, 
          @PERSITUACAO 
       ) 
 end 
 else 
 begin 
";
			// Only these eight columns change on an existing row. For example, a new DTA_VALIDADE
			// or CURVA_ABCQ is ignored when the row already exists.
			sSQL += @" update 
       TB_PRODUTO_ESTOQUE 
    set 
       VALOR_VENDA = @VALORVENDA, 
       VALOR_COMPRA = @VALORCOMPRA, 
       QTA_EMBALAGEM = @QTAEMBALAGEM, 
       QTA_ESTOQUE = @QTAESTOQUE, 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO, 
       PER_MARGEM = @PERMARGEM, 
       STATUS_PRODUTO = @STATUSPRODUTO, 
       FLAG_CONTROLE = @FLAGCONTROLE 
    where 
       COD_LOJA = @CODLOJA and 
       COD_PRODUTO = @CODPRODUTO 
 end 
 
";
			
			return sSQL;
		}
		
		/// <summary>
		/// The names given here must match the @ placeholders exactly. The SQL uses QTAESTMINIMO,
		/// not a name built from QTA_ESTOQUE_MINIMO, so the two must change together.
		/// </summary>
		public string SQL_AddParametrosEmLote(string sSQL)
		{
			sSQL = sSQL.Parametro("CODPRODUTO", COD_PRODUTO);
			sSQL = sSQL.Parametro("CODLOJA", COD_LOJA);
			// Dates, nullable values and numbers pass true as the third argument, while text
			// fields do not. What that flag does is decided inside Parametro.
			sSQL = sSQL.Parametro("DTACOMPRA", DTA_COMPRA, true);
			sSQL = sSQL.Parametro("DTAATUAL", DTA_ATUAL, true);
			sSQL = sSQL.Parametro("DTAVALIDADE", DTA_VALIDADE, true);
			sSQL = sSQL.Parametro("FLAGMAXIMO", FLAG_MAXIMO);
			sSQL = sSQL.Parametro("PORCENTODESCONTO", PORCENTO_DESCONTO, true);
			sSQL = sSQL.Parametro("DESCONTOMAXIMO", DESCONTO_MAXIMO, true);
			sSQL = sSQL.Parametro("VALORPRECOANTERIOR", VALOR_PRECO_ANTERIOR, true);
			sSQL = sSQL.Parametro("VALORVENDA", VALOR_VENDA, true);
			sSQL = sSQL.Parametro("VALORDESCONTO1", VALOR_DESCONTO_1, true);
			sSQL = sSQL.Parametro("VALORCOMPRA", VALOR_COMPRA, true);
			sSQL = sSQL.Parametro("CODENDERECOPRODUTO", COD_ENDERECO_PRODUTO);
			sSQL = sSQL.Parametro("CURVAABCQ", CURVA_ABCQ);
			sSQL = sSQL.Parametro("CURVAABCV", CURVA_ABCV);
			sSQL = sSQL.Parametro("CURVARANKQ", CURVA_RANKQ);
			sSQL = sSQL.Parametro("CURVARANKV", CURVA_RANKV);
			sSQL = sSQL.Parametro("DTAESTOQUEZERADO", DTA_ESTOQUE_ZERADO, true);
			sSQL = sSQL.Parametro("DTAULTIMACOMPRA", DTA_ULTIMA_COMPRA, true);
			sSQL = sSQL.Parametro("DTAULTIMAENTRADA", DTA_ULTIMA_ENTRADA, true);
			sSQL = sSQL.Parametro("DTAULTIMAVENDA", DTA_ULTIMA_VENDA, true);
			sSQL = sSQL.Parametro("TRIBUTACAO", TRIBUTACAO, true);
			sSQL = sSQL.Parametro("FLAGENDERECO", FLAG_ENDERECO);
			sSQL = sSQL.Parametro("QTADEMANDACALCULADA", QTA_DEMANDA_CALCULADA, true);
			sSQL = sSQL.Parametro("QTADEMANDAINFORMADA", QTA_DEMANDA_INFORMADA, true);
			sSQL = sSQL.Parametro("QTAEMPE", QTA_EMPE, true);
			sSQL = sSQL.Parametro("QTAFALTA", QTA_FALTA, true);
			sSQL = sSQL.Parametro("QTAESTOQUE", QTA_ESTOQUE, true);
			sSQL = sSQL.Parametro("QTAESTMINIMO", QTA_ESTOQUE_MINIMO, true);
			sSQL = sSQL.Parametro("QTAPENDENTE", QTA_PENDENTE, true);
			sSQL = sSQL.Parametro("VALORPMU", VALOR_PMU, true);
			sSQL = sSQL.Parametro("CODLOTE", COD_LOTE);
			sSQL = sSQL.Parametro("FLAGETIQUETA", FLAG_ETIQUETA);
			sSQL = sSQL.Parametro("DTAALTERACAOVALOR", DTA_ALTERACAO_VALOR, true);
			sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
			sSQL = sSQL.Parametro("QTAEMBALAGEM", QTA_EMBALAGEM, true);
			sSQL = sSQL.Parametro("PERMARGEM", PER_MARGEM, true);
			sSQL = sSQL.Parametro("PERCONVERSOR", PER_CONVERSOR, true);
			sSQL = sSQL.Parametro("STATUSPRODUTO", STATUS_PRODUTO);
			sSQL = sSQL.Parametro("FLAGCONTROLE", FLAG_CONTROLE);
			sSQL = sSQL.Parametro("FLGMARGEM", FLG_MARGEM);
			sSQL = sSQL.Parametro("FLGCONCILIACAO", FLG_CONCILIACAO);
			sSQL = sSQL.Parametro("FLGEXCLUSAO", FLG_EXCLUSAO);
			sSQL = sSQL.Parametro("FLAGKIT", FLAG_KIT);
			sSQL = sSQL.Parametro("QTDCONCILIACAO", QTD_CONCILIACAO, true);
			sSQL = sSQL.Parametro("CODSITUACAO", COD_SITUACAO);
			sSQL = sSQL.Parametro("CODTRIBUTACAO", COD_TRIBUTACAO);
			sSQL = sSQL.Parametro("VALORIPI", VALOR_IPI, true);
			sSQL = sSQL.Parametro("PERSITUACAO", PER_SITUACAO, true);
			return sSQL;
		}
	}
}
