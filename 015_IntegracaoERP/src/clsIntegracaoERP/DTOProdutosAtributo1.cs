/*
 * Builds a T-SQL upsert for tb_atributo_1 that matches rows by description rather than by code,
 * and fills its placeholders from this object's fields. Every assignment to DSC_ATRIBUTO_1 passes
 * through GetDescricao, so the description that is matched and stored is the cut and cleaned one.
 */
using System;
using Auxiliares;
namespace clsIntegracaoERP
{
	public class DTOProdutosAtributo1
	{
		private string m_DSC_ATRIBUTO_1;
		public string COD_ATRIBUTO_1;
		public string DSC_ATRIBUTO_1
		{
			get { return m_DSC_ATRIBUTO_1; }
			set { m_DSC_ATRIBUTO_1 = GetDescricao(value); }
		}
		public string DTA_ULT_ALTERACAO;
		public int ORDEM_REL;
		
		public DTOProdutosAtributo1()
		{
			DTA_ULT_ALTERACAO = "getdate()";
		}
		
		public string SQL_InsertUpdate()
		{
			string sSQL = "";
			
			sSQL += @" if ( 
       not exists(select top 1 1 from tb_atributo_1 
          where 
    DSC_ATRIBUTO_1 = @DSCATRIBUTO1        ) 
     )
 begin 
";
			// A new row gets the lowest free positive integer code. With '1' and '2' taken, the
			// lookup for 3 returns NULL; NULL <> '' is not true, so ELSE sets @TESTE to '3' and
			// the loop stops. @TESTE and @ICOUNT must already be declared in the batch this text
			// runs in.
			sSQL += @" SELECT @TESTE = '', @ICOUNT = 1
 WHILE @TESTE = ''
 BEGIN
    SELECT @TESTE = (SELECT COD_ATRIBUTO_1 FROM tb_atributo_1 WHERE COD_ATRIBUTO_1 = CONVERT(VARCHAR,@ICOUNT))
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
       tb_atributo_1 
       ( 
          COD_ATRIBUTO_1, 
          DSC_ATRIBUTO_1, 
          DTA_ULT_ALTERACAO, 
          ORDEM_REL 
       ) 
    values 
       (
          @TESTE, 
          @DSCATRIBUTO1, 
          @DTAULTALTERACAO, 
          @ORDEMREL 
       ) 
 end 
 else 
 begin 
";
			sSQL += @" update 
       tb_atributo_1 
    set 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO, 
       ORDEM_REL = @ORDEMREL 
    where 
       DSC_ATRIBUTO_1 = @DSCATRIBUTO1 
 end 
 
";
			
			return sSQL;
		}
		
		public string SQL_AddParametrosEmLote(string sSQL)
		{
			sSQL = sSQL.Parametro("CODATRIBUTO1", COD_ATRIBUTO_1);
			sSQL = sSQL.Parametro("DSCATRIBUTO1", DSC_ATRIBUTO_1);
			sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
			sSQL = sSQL.Parametro("ORDEMREL", ORDEM_REL, true);
			return sSQL;
		}
		
		public static string GetDescricao(string sDescricao)
		{
			// PadRight(100) keeps Substring(0, 30) from throwing on short input. A null value ends
			// up empty, and any text past 30 characters is dropped before trimming.
			sDescricao = Publicas.objSTR.SemAcento((sDescricao??"").PadRight(100).Substring(0, 30).Trim());
			sDescricao = Publicas.objAUX.TiraAcento(sDescricao.Replace("'", ""));
			
			return sDescricao;
		}
	}
}
