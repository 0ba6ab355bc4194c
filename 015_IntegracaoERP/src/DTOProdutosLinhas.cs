public class DTOProdutosLinhas
{
	private string m_DSC_LINHA_PRODUTO;
	public string DSC_LINHA_PRODUTO
	{
		get { return m_DSC_LINHA_PRODUTO; }
		// Normalized through GetDescricao and cut to 40 characters; this value is also the match
		// key in the upsert.
		set { m_DSC_LINHA_PRODUTO = GetDescricao(value ?? ""); }
	}
	public string COD_LINHA_PRODUTO;
	public string DTA_ULT_ALTERACAO;
	public string FLAG_DESCONTO;
	public decimal? PER_DESCONTO;

	public DTOProdutosLinhas()
	{
		DTA_ULT_ALTERACAO = "getdate()";
	}
	public string SQL_InsertUpdate()
	{
		string sSQL = "";
		sSQL += @" if ( 
       not exists(select top 1 1 from tb_linha_produto 
          where 
    DSC_LINHA_PRODUTO = @DSCLINHAPRODUTO 
       ) 
     )
 begin 
";
		sSQL += @" SELECT @TESTE = '', @ICOUNT = 1
 WHILE @TESTE = ''
 BEGIN
    SELECT @TESTE = (SELECT COD_LINHA_PRODUTO FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = CONVERT(VARCHAR,@ICOUNT))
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
       tb_linha_produto 
       ( 
          COD_LINHA_PRODUTO, 
          DSC_LINHA_PRODUTO, 
          DTA_ULT_ALTERACAO, 
          FLAG_DESCONTO, 
          PER_DESCONTO 
       ) 
    values 
       (
          @TESTE, 
          @DSCLINHAPRODUTO, 
          @DTAULTALTERACAO, 
          @FLAGDESCONTO, 
          @PERDESCONTO 
       ) 
 end 
 else 
 begin 
";
		sSQL += @" update 
       tb_linha_produto 
    set 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO, 
       FLAG_DESCONTO = @FLAGDESCONTO, 
       PER_DESCONTO = @PERDESCONTO 
    where 
       DSC_LINHA_PRODUTO = @DSCLINHAPRODUTO 
 end 
 
";
		return sSQL;
	}
	public string SQL_AddParametrosEmLote(string sSQL)
	{
		// The template takes its code from @TESTE, so @CODLINHAPRODUTO does not occur there and
		// this call leaves the text unchanged.
		sSQL = sSQL.Parametro("CODLINHAPRODUTO", COD_LINHA_PRODUTO);
		sSQL = sSQL.Parametro("DSCLINHAPRODUTO", DSC_LINHA_PRODUTO);
		sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
		sSQL = sSQL.Parametro("FLAGDESCONTO", FLAG_DESCONTO);
		// A null PER_DESCONTO is written as NULL.
		sSQL = sSQL.Parametro("PERDESCONTO", PER_DESCONTO, true);
		return sSQL;
	}
	public static string GetDescricao(string sDescricao)
	{
		sDescricao = Auxiliares.Publicas.objSTR.SemAcento((sDescricao ?? "").PadRight(100).Substring(0, 40).Trim());
		sDescricao = Auxiliares.Publicas.objAUX.TiraAcento(sDescricao.Replace("'", ""));
		return sDescricao;
	}
}
