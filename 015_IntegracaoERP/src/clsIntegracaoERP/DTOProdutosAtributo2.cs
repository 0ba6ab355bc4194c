/*
 * Uses the same upsert pattern for tb_atributo_2. An existing row with the normalized description
 * only gets its change date and ORDEM_REL refreshed; otherwise a row is inserted under a newly
 * numbered code. The names in SQL_AddParametrosEmLote must match the placeholders that
 * SQL_InsertUpdate writes.
 */
using System;
using Auxiliares;
namespace clsIntegracaoERP
{
	public class DTOProdutosAtributo2
	{
		private string m_DSC_ATRIBUTO_2;
		public string COD_ATRIBUTO_2;
		public string DSC_ATRIBUTO_2
		{
			get { return m_DSC_ATRIBUTO_2; }
			set { m_DSC_ATRIBUTO_2 = GetDescricao(value); }
		}
		public string DTA_ULT_ALTERACAO;
		/// <summary>
		/// Nullable here, so ORDEM_REL can reach Parametro as null.
		/// </summary>
		public int? ORDEM_REL;
		
		public DTOProdutosAtributo2()
		{
			DTA_ULT_ALTERACAO = "getdate()";
		}
		
		public string SQL_InsertUpdate()
		{
			string sSQL = "";
			
			sSQL += @" if ( 
       not exists(select top 1 1 from tb_atributo_2 
          where 
    DSC_ATRIBUTO_2 = @DSCATRIBUTO2 
       ) 
     )
 begin 
";
			// @ICOUNT climbs from 1 until no row has that code as text. For example, an empty
			// table yields '1'.
			sSQL += @" SELECT @TESTE = '', @ICOUNT = 1
 WHILE @TESTE = ''
 BEGIN
    SELECT @TESTE = (SELECT COD_ATRIBUTO_2 FROM tb_atributo_2 WHERE COD_ATRIBUTO_2 = CONVERT(VARCHAR,@ICOUNT))
    IF @TESTE <> '' 
    BEGIN
       SELECT @TESTE = '', @ICOUNT = @ICOUNT + 1
    END
    ELSE
    BEGIN
    SELECT @TESTE = CONVERT(VARCHAR,@ICOUNT)
    END
 END
 
 insert into 
       tb_atributo_2 
       ( 
          COD_ATRIBUTO_2, 
          DSC_ATRIBUTO_2, 
          DTA_ULT_ALTERACAO, 
          ORDEM_REL 
       ) 
    values 
       (
          @TESTE, 
          @DSCATRIBUTO2, 
          @DTAULTALTERACAO, 
          @ORDEMREL 
       ) 
 end 
 else 
 begin 
";
			sSQL += @" update 
       tb_atributo_2 
    set 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO, 
       ORDEM_REL = @ORDEMREL 
    where 
       DSC_ATRIBUTO_2 = @DSCATRIBUTO2 
 end 
 
";
			
			return sSQL;
		}
		
		public string SQL_AddParametrosEmLote(string sSQL)
		{
			sSQL = sSQL.Parametro("CODATRIBUTO2", COD_ATRIBUTO_2);
			sSQL = sSQL.Parametro("DSCATRIBUTO2", DSC_ATRIBUTO_2);
			sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
			sSQL = sSQL.Parametro("ORDEMREL", ORDEM_REL, true);
			return sSQL;
		}
		
		public static string GetDescricao(string sDescricao)
		{
			// A 40-character value keeps its first 30 characters, trimmed. Two descriptions that
			// share those 30 characters therefore upsert the same row.
			sDescricao = Publicas.objSTR.SemAcento((sDescricao??"").PadRight(100).Substring(0, 30).Trim());
			sDescricao = Publicas.objAUX.TiraAcento(sDescricao.Replace("'", ""));
			
			return sDescricao;
		}
	}
}
