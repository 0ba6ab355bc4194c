/*
 * Builds an upsert for tb_codigo_alternativo, where a row is identified by product, alternative
 * code, manufacturer and store together, and fills its placeholders from the public fields. When
 * all four match, only the description, status and change date are rewritten; otherwise every
 * field is inserted.
 */
using Auxiliares;
namespace clsIntegracaoERP
{
	public class DTOProdutosCodigoAlternativo
	{
		public string COD_PRODUTO;
		public string COD_ALTERNATIVO;
		public string DSC_ALTERNATIVO;
		public string COD_FABRICANTE;
		public string COD_LOJA;
		public string STATUS_ALTERNATIVO;
		public string DTA_ULT_ALTERACAO;
		
		public DTOProdutosCodigoAlternativo()
		{
			// With these defaults a fresh object inserts an active ('A') row with an empty
			// description and manufacturer. Because COD_FABRICANTE is part of the key, leaving it
			// unset matches rows whose manufacturer is ''.
			DSC_ALTERNATIVO = "";
			COD_FABRICANTE = "";
			DTA_ULT_ALTERACAO = "getdate()";
			STATUS_ALTERNATIVO = "A";
		}
		
		public string SQL_InsertUpdate()
		{
			string sSQL = "";
			
			sSQL += @" if ( 
       not exists(select top 1 1 from tb_codigo_alternativo 
          where 
    COD_ALTERNATIVO = @CODALTERNATIVO and 
    COD_FABRICANTE = @CODFABRICANTE and 
    COD_LOJA = @CODLOJA and 
    COD_PRODUTO = @CODPRODUTO 
       ) 
     )
 begin 
";
			sSQL += @" insert into 
       tb_codigo_alternativo 
       ( 
          COD_PRODUTO, 
          COD_ALTERNATIVO, 
          DSC_ALTERNATIVO, 
          COD_FABRICANTE, 
          COD_LOJA, 
          STATUS_ALTERNATIVO, 
          DTA_ULT_ALTERACAO 
       ) 
    values 
       (
          @CODPRODUTO, 
          @CODALTERNATIVO, 
          @DSCALTERNATIVO, 
          @CODFABRICANTE, 
          @CODLOJA, 
          @STATUSALTERNATIVO, 
          @DTAULTALTERACAO 
       ) 
 end 
 else 
 begin 
";
			sSQL += @" update 
       tb_codigo_alternativo 
    set 
       DSC_ALTERNATIVO = @DSCALTERNATIVO, 
       STATUS_ALTERNATIVO = @STATUSALTERNATIVO, 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO 
    where 
       COD_ALTERNATIVO = @CODALTERNATIVO and 
       COD_FABRICANTE = @CODFABRICANTE and 
       COD_LOJA = @CODLOJA and 
       COD_PRODUTO = @CODPRODUTO 
 end 
 
";
			
			return sSQL;
		}
		
		/// <summary>
		/// Each Parametro call returns new text, so the result must be reassigned every time. Only
		/// the change date is passed with true as the third argument.
		/// </summary>
		public string SQL_AddParametrosEmLote(string sSQL)
		{
			sSQL = sSQL.Parametro("CODPRODUTO", COD_PRODUTO);
			sSQL = sSQL.Parametro("CODALTERNATIVO", COD_ALTERNATIVO);
			sSQL = sSQL.Parametro("DSCALTERNATIVO", DSC_ALTERNATIVO);
			sSQL = sSQL.Parametro("CODFABRICANTE", COD_FABRICANTE);
			sSQL = sSQL.Parametro("CODLOJA", COD_LOJA);
			sSQL = sSQL.Parametro("STATUSALTERNATIVO", STATUS_ALTERNATIVO);
			sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
			return sSQL;
		}
	}
}
