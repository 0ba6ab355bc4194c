/*
 * Builds an upsert for TB_LOTE, where a batch is identified by store, product and batch number,
 * and fills its placeholders from the fields. Existing batches get status, quantity, expiry and
 * change date updated. The entry quantity, movement number, movement date and manufacturing date
 * are written only on insert.
 */
using Auxiliares;
namespace clsIntegracaoERP
{
	public class DTOProdutosLotes
	{
		public string NRO_LOTE;
		public string COD_PRODUTO;
		public string STATUS_LOTE;
		public decimal QTA_LOTE;
		public string COD_LOJA;
		/// <summary>
		/// These dates are strings, so the caller supplies their text. DTA_VENCIMENTO has no
		/// default and stays null unless set.
		/// </summary>
		public string DTA_VENCIMENTO;
		public string DTA_FABRICACAO;
		public string DTA_ULT_ALTERACAO;
		public string NRO_MOVIMENTACAO;
		public string DTA_MOVIMENTACAO;
		public decimal QTA_ENTRADA;
		
		public DTOProdutosLotes()
		{
			DTA_ULT_ALTERACAO = "getdate()";
			DTA_MOVIMENTACAO = "getdate()";
			// A fixed manufacturing date in yyyyMMdd HH:mm:ss form, used whenever the caller sets
			// none. Both date defaults above are the SQL text getdate().
			DTA_FABRICACAO = "20000101 00:00:00";
			STATUS_LOTE = "A";
		}
		
		public string SQL_InsertUpdate()
		{
			string sSQL = "";
			
			sSQL += @" if ( 
       not exists(select top 1 1 from TB_LOTE 
          where 
    COD_LOJA = @CODLOJA and 
    COD_PRODUTO = @CODPRODUTO and 
    NRO_LOTE = @NROLOTE 
       ) 
     )
 begin 
";
			sSQL += @" insert into 
       TB_LOTE 
       ( 
          NRO_LOTE, 
          COD_PRODUTO, 
          STATUS_LOTE, 
          QTA_LOTE, 
          COD_LOJA, 
          DTA_VENCIMENTO, 
          DTA_FABRICACAO, 
          DTA_ULT_ALTERACAO, 
          NRO_MOVIMENTACAO, 
          DTA_MOVIMENTACAO, 
          QTA_ENTRADA 
       ) 
    values 
       (
          @NROLOTE, 
          @CODPRODUTO, 
          @STATUSLOTE, 
          @QTALOTE, 
          @CODLOJA, 
          @DTAVENCIMENTO, 
          @DTAFABRICACAO, 
          @DTAULTALTERACAO, 
          @NROMOVIMENTACAO, 
          @DTAMOVIMENTACAO, 
          @QTAENTRADA 
       ) 
 end 
 else 
 begin 
";
			sSQL += @" update 
       TB_LOTE 
    set 
       STATUS_LOTE = @STATUSLOTE, 
       QTA_LOTE = @QTALOTE, 
       DTA_VENCIMENTO = @DTAVENCIMENTO, 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO 
    where 
       COD_LOJA = @CODLOJA and 
       COD_PRODUTO = @CODPRODUTO and 
       NRO_LOTE = @NROLOTE 
 end 
 
";
			
			return sSQL;
		}
		
		public string SQL_AddParametrosEmLote(string sSQL)
		{
			sSQL = sSQL.Parametro("NROLOTE", NRO_LOTE);
			sSQL = sSQL.Parametro("CODPRODUTO", COD_PRODUTO);
			sSQL = sSQL.Parametro("STATUSLOTE", STATUS_LOTE);
			sSQL = sSQL.Parametro("QTALOTE", QTA_LOTE, true);
			sSQL = sSQL.Parametro("CODLOJA", COD_LOJA);
			// The two date strings without a getdate() default go without true. DTA_ULT_ALTERACAO
			// and DTA_MOVIMENTACAO, which default to getdate(), go with true.
			sSQL = sSQL.Parametro("DTAVENCIMENTO", DTA_VENCIMENTO);
			sSQL = sSQL.Parametro("DTAFABRICACAO", DTA_FABRICACAO);
			sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
			sSQL = sSQL.Parametro("NROMOVIMENTACAO", NRO_MOVIMENTACAO);
			sSQL = sSQL.Parametro("DTAMOVIMENTACAO", DTA_MOVIMENTACAO, true);
			sSQL = sSQL.Parametro("QTAENTRADA", QTA_ENTRADA, true);
			return sSQL;
		}
	}
}
