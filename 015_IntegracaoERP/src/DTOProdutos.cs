/// <summary>
/// Holds one product row and builds a T-SQL upsert on tb_produto_basico keyed by COD_PRODUTO, which
/// the caller supplies; no code is generated on the server. SQL_InsertUpdate returns the template,
/// and SQL_AddParametrosEmLote fills its markers through Parametro. Nullable numbers become either
/// NULL or an unquoted number. Both description setters upper-case and cut the text through
/// GetDescricao.
/// </summary>
public class DTOProdutos
{
	private string m_DSC_PRODUTO;
	public string DSC_PRODUTO
	{
		get { return m_DSC_PRODUTO; }
		// Null becomes empty, and the text is upper-cased and cut to its first 30 characters
		// before normalizing.
		set { m_DSC_PRODUTO = GetDescricao(value ?? "", 30); }
	}
	private string m_DSC_TECNICO;
	public string DSC_TECNICO
	{
		get { return m_DSC_TECNICO; }
		// Same normalizing as DSC_PRODUTO, but cut to 50 characters.
		set { m_DSC_TECNICO = GetDescricao(value ?? "", 50); }
	}

	public string COD_PRODUTO;
	public string COD_LINHA_PRODUTO;
	public string COD_ATRIBUTO_1;
	public string COD_ATRIBUTO_2;
	public string COD_FABRICANTE;
	public string COD_UNIDADE;
	public string COD_GRUPO_PRODUTO;
	public string COD_TIPO_PRODUTO;
	/// <summary>
	/// A null value is written as NULL; otherwise the value is written without quotes and with a
	/// dot separator, so 2,5 becomes 2.5.
	/// </summary>
	public decimal? QTA_INFO;
	public string DTA_ULT_ALTERACAO;
	public string COD_CLASSIFICACAO;
	public string FLAG_ARREDONDAMENTO;
	public string FLAG_PROPRIO;
	public int? COD_UNIDADE_MEDIDA;
	public string FLG_REDUCAO;
	public string DTA_INCLUSAO;
	public string DSC_OBSERVACAO;
	public string DSC_CEST;
	public decimal? NRO_ALTURA;
	public int? COD_ALTURA;
	public decimal? NRO_LARGURA;
	public int? COD_LARGURA;
	public decimal? NRO_COMPRIMENTO;
	public int? COD_COMPRIMENTO;

	/// <summary>
	/// Dates default to the SQL expression getdate(), which is sent unquoted; the flags and
	/// COD_TIPO_PRODUTO default to N.
	/// </summary>
	public DTOProdutos()
	{
		FLAG_ARREDONDAMENTO = "N";
		FLAG_PROPRIO = "N";
		DTA_ULT_ALTERACAO = "getdate()";
		DTA_INCLUSAO = "getdate()";
		COD_TIPO_PRODUTO = "N";
		FLAG_ARREDONDAMENTO = "N";
		FLAG_PROPRIO = "N";
	}
	public string SQL_InsertUpdate()
	{
		string sSQL = "";
		sSQL += @" if ( 
       not exists(select top 1 1 from tb_produto_basico 
          where 
    COD_PRODUTO = @CODPRODUTO 
       ) 
     )
 begin 
";
		sSQL += @" insert into 
       tb_produto_basico 
       ( 
          COD_PRODUTO, 
          COD_LINHA_PRODUTO, 
          COD_ATRIBUTO_1, 
          COD_ATRIBUTO_2, 
          COD_FABRICANTE, 
          COD_UNIDADE, 
          DSC_PRODUTO, 
          DSC_TECNICO, 
          COD_GRUPO_PRODUTO, 
          COD_TIPO_PRODUTO, 
          QTA_INFO, 
          DTA_ULT_ALTERACAO, 
          COD_CLASSIFICACAO, 
          FLAG_ARREDONDAMENTO, 
          FLAG_PROPRIO, 
          COD_UNIDADE_MEDIDA, 
          FLG_REDUCAO, 
          DTA_INCLUSAO, 
          DSC_OBSERVACAO, 
          DSC_CEST, 
          NRO_ALTURA, 
          COD_ALTURA, 
          NRO_LARGURA, 
          COD_LARGURA, 
          NRO_COMPRIMENTO, 
          COD_COMPRIMENTO 
       ) 
    values 
       (
          @CODPRODUTO, 
          @CODLINHAPRODUTO, 
          @CODATRIBUTO1, 
          @CODATRIBUTO2, 
          @CODFABRICANTE, 
          @CODUNIDADE, 
          @DSCPRODUTO, 
          @DSCTECNICO, 
          @CODGRUPOPRODUTO, 
          @CODTIPOPRODUTO, 
          @QTAINFO, 
          @DTAULTALTERACAO, 
          @CODCLASSIFICACAO, 
          @FLAGARREDONDAMENTO, 
          @FLAGPROPRIO, 
          @CODMEDIDA, 
          @FLGREDUCAO, 
          @DTAINCLUSAO, 
          @DSCOBSERVACAO, 
          @DSCCEST, 
          @NROALTURA, 
          @CODALTURA, 
          @NROLARGURA, 
          @CODLARGURA, 
          @NROCOMPRIMENTO, 
          @CODCOMPRIMENTO 
       ) 
 end 
 else 
 begin 
";
		// The update branch leaves COD_FABRICANTE, COD_GRUPO_PRODUTO, the flags, the measures and
		// DTA_INCLUSAO as stored. Setting COD_PRODUTO to itself changes nothing, because the WHERE
		// clause uses the same value.
		sSQL += @" update 
       tb_produto_basico 
    set 
       COD_PRODUTO = @CODPRODUTO, 
       COD_LINHA_PRODUTO = @CODLINHAPRODUTO, 
       COD_ATRIBUTO_1 = @CODATRIBUTO1, 
       COD_ATRIBUTO_2 = @CODATRIBUTO2, 
       COD_UNIDADE = @CODUNIDADE, 
       DSC_PRODUTO = @DSCPRODUTO, 
       DSC_TECNICO = @DSCTECNICO, 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO 
    where 
       COD_PRODUTO = @CODPRODUTO 
 end 
 
";
		return sSQL;
	}
	public string SQL_AddParametrosEmLote(string sSQL)
	{
		sSQL = sSQL.Parametro("CODPRODUTO", COD_PRODUTO);
		sSQL = sSQL.Parametro("CODLINHAPRODUTO", COD_LINHA_PRODUTO);
		sSQL = sSQL.Parametro("CODATRIBUTO1", COD_ATRIBUTO_1);
		sSQL = sSQL.Parametro("CODATRIBUTO2", COD_ATRIBUTO_2);
		sSQL = sSQL.Parametro("CODFABRICANTE", COD_FABRICANTE);
		sSQL = sSQL.Parametro("CODUNIDADE", COD_UNIDADE);
		sSQL = sSQL.Parametro("DSCPRODUTO", DSC_PRODUTO);
		sSQL = sSQL.Parametro("DSCTECNICO", DSC_TECNICO);
		sSQL = sSQL.Parametro("CODGRUPOPRODUTO", COD_GRUPO_PRODUTO);
		sSQL = sSQL.Parametro("CODTIPOPRODUTO", COD_TIPO_PRODUTO);
		// bSemAspas changes only strings, so it has no effect on decimals and ints; it matters for
		// the getdate() strings.
		sSQL = sSQL.Parametro("QTAINFO", QTA_INFO, true);
		sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
		sSQL = sSQL.Parametro("CODCLASSIFICACAO", COD_CLASSIFICACAO);
		sSQL = sSQL.Parametro("FLAGARREDONDAMENTO", FLAG_ARREDONDAMENTO);
		sSQL = sSQL.Parametro("FLAGPROPRIO", FLAG_PROPRIO);
		sSQL = sSQL.Parametro("CODMEDIDA", COD_UNIDADE_MEDIDA, true);
		sSQL = sSQL.Parametro("FLGREDUCAO", FLG_REDUCAO);
		sSQL = sSQL.Parametro("DTAINCLUSAO", DTA_INCLUSAO, true);
		sSQL = sSQL.Parametro("DSCOBSERVACAO", DSC_OBSERVACAO);
		sSQL = sSQL.Parametro("DSCCEST", DSC_CEST);
		sSQL = sSQL.Parametro("NROALTURA", NRO_ALTURA, true);
		sSQL = sSQL.Parametro("CODALTURA", COD_ALTURA, true);
		sSQL = sSQL.Parametro("NROLARGURA", NRO_LARGURA, true);
		sSQL = sSQL.Parametro("CODLARGURA", COD_LARGURA, true);
		sSQL = sSQL.Parametro("NROCOMPRIMENTO", NRO_COMPRIMENTO, true);
		sSQL = sSQL.Parametro("CODCOMPRIMENTO", COD_COMPRIMENTO, true);

		return sSQL;
	}
	/// <summary>
	/// iTamanho must be between 0 and 100: the text is padded to 100, so a larger size makes
	/// Substring throw ArgumentOutOfRangeException. Upper-casing follows the current culture.
	/// </summary>
	public static string GetDescricao(string sDescricao, int iTamanho)
	{
		sDescricao = Auxiliares.Publicas.objSTR.SemAcento((sDescricao ?? "").ToUpper().PadRight(100).Substring(0, iTamanho).Trim());
		sDescricao = Auxiliares.Publicas.objAUX.TiraAcento(sDescricao.Replace("'", ""));
		return sDescricao;
	}
}
