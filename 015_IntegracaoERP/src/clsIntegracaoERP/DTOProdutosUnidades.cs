/*
 * Builds an upsert for TB_UNIDADE that matches units by normalized description and fills its
 * placeholders from the fields. Unlike the attribute tables, the insert uses COD_UNIDADE as the
 * caller set it, and an existing unit only gets its change date refreshed.
 */
using System;
using Auxiliares;
namespace clsIntegracaoERP
{
	public class DTOProdutosUnidades
	{
		private string m_DSC_UNIDADE;
		public string COD_UNIDADE;
		public string DSC_UNIDADE
		{
			get { return m_DSC_UNIDADE; }
			set { m_DSC_UNIDADE = GetDescricao(value); }
		}
		public string DTA_ULT_ALTERACAO;
		
		public DTOProdutosUnidades()
		{
			DTA_ULT_ALTERACAO = "getdate()";
		}
		
		public string SQL_InsertUpdate()
		{
			string sSQL = "";
			
			sSQL += @" if ( 
       not exists(select top 1 1 from TB_UNIDADE 
          where 
             DSC_UNIDADE = @DSCUNIDADE 
       ) 
     )
 begin 
";
			sSQL += @" insert into 
       TB_UNIDADE 
       ( 
          COD_UNIDADE, 
          DSC_UNIDADE, 
          DTA_ULT_ALTERACAO 
       ) 
    values 
       (
          @CODUNIDADE, 
          @DSCUNIDADE, 
          @DTAULTALTERACAO 
       ) 
 end 
 else 
 begin 
";
			sSQL += @" update 
       TB_UNIDADE 
    set 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO 
    where 
       DSC_UNIDADE = @DSCUNIDADE 
 end 
 
";
			
			return sSQL;
		}
		
		public string SQL_AddParametrosEmLote(string sSQL)
		{
			sSQL = sSQL.Parametro("CODUNIDADE", COD_UNIDADE);
			sSQL = sSQL.Parametro("DSCUNIDADE", DSC_UNIDADE);
			sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
			return sSQL;
		}
		
		public static string GetDescricao(string sDescricao)
		{
			// Applies the same cleaning as the attribute descriptions but cuts to 20 characters.
			// Two names that share their first 20 characters therefore find the same unit.
			sDescricao = Publicas.objSTR.SemAcento((sDescricao??"").PadRight(100).Substring(0, 20).Trim());
			sDescricao = Publicas.objAUX.TiraAcento(sDescricao.Replace("'", ""));
			
			return sDescricao;
		}
	}
}
