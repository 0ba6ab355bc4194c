public class DTOFabricantes {
	private string m_DSC_FANTASIA;
	public string DSC_FANTASIA {
		get { return m_DSC_FANTASIA; }
		// Null is treated as an empty string before normalizing, so a null assignment still stores
		// GetDescricao's result for empty input.
		set { m_DSC_FANTASIA = GetDescricao(value ?? ""); }
	}
	private string m_DSC_RAZAO;
	public string DSC_RAZAO {
		get { return m_DSC_RAZAO; }
		set { m_DSC_RAZAO = GetDescricao(value ?? ""); }
	}
	public string COD_FABRICANTE;
	public string COD_INTERNO;
	public string DSC_BAIRRO;
	public string DSC_ESPECIALISTA;
	public string DSC_ENDERECO;
	public string DSC_MUNICIPIO;
	public string COD_ORGAO;
	public string COD_ORGAOUF;
	public string NRO_CEP;
	public string CNPJCPF;
	public string INSCRICAO_ESTADUAL;
	/// <summary>
	/// A DateTime, so if never set it stays DateTime.MinValue and is still written as a quoted
	/// date. The date branch of Parametro quotes even when bSemAspas is true.
	/// </summary>
	public System.DateTime DTA_VALIDADE;
	public string DDD_FAX;
	public string NRO_FAX;
	public string DDD_TELEFONE;
	public string NRO_TELEFONE;
	public string STATUS_FABRICANTE;
	public string COD_TIPO_FABRICANTE;
	public string FLAG_PRECO;
	public string FLAG_CADASTRO;
	public string FLAG_PEDIDO;
	public string FLAG_CONSIGNADO;
	public string FLAG_NOTA;
	public string FLAG_SISTEMA_PRECO;
	public string FLAG_SISTEMA_PEDIDO;
	public string FLAG_SISTEMA_NOTA;
	public string DSC_PRECO;
	public string DSC_PEDIDO_PROGRAMA;
	public string DSC_PEDIDO_ENVIAR;
	public string DSC_PEDIDO_RECEBER;
	public string DSC_NOTA;
	public string DDD_CELULAR;
	public string NRO_CELULAR;
	public string NRO_AGENCIA;
	public string NRO_CONTA;
	public string DSC_EMAIL;
	public string DSC_SITE;
	public string UF;
	public string NRO_BANCO;
	/// <summary>
	/// Holds a SQL expression, not a date. Because it is passed with bSemAspas true, the default
	/// getdate() reaches the server unquoted and is evaluated there.
	/// </summary>
	public string DTA_ULT_ALTERACAO;
	public string FLAG_ESTOQUE;
	public string FLAG_PEDIDO_TXT;

	public DTOFabricantes() {
		DTA_ULT_ALTERACAO = "getdate()";
		STATUS_FABRICANTE = "A";
		COD_TIPO_FABRICANTE = "A";
	}

	/// <summary>
	/// Rows are matched by DSC_FANTASIA plus COD_TIPO_FABRICANTE, not by COD_FABRICANTE, so two
	/// rows with the same DSC_FANTASIA and type count as one.
	/// </summary>
	public string SQL_InsertUpdate() {
		string sSQL = "";
		sSQL += @" if ( 
       not exists(select top 1 1 from TB_FABRICANTE 
          where 
             DSC_FANTASIA = @DSCFANTASIA AND 
             COD_TIPO_FABRICANTE = @CODTIPOFABRICANTE 
       ) 
     )
 begin 
";
		// Picks the lowest free numeric code, with @ICOUNT starting at 1. A hit resets @TESTE to
		// '' and tries the next number. A miss leaves @TESTE NULL, so the <> test fails and the
		// ELSE branch stores the number, which ends the loop. With codes '1', '2' and '4' present,
		// the new row gets '3'.
		sSQL += @" SELECT @TESTE = '', @ICOUNT = 1
 WHILE @TESTE = ''
 BEGIN
    SELECT @TESTE = (SELECT COD_FABRICANTE FROM tb_fabricante WHERE COD_FABRICANTE = CONVERT(VARCHAR,@ICOUNT))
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
       TB_FABRICANTE 
       ( 
          COD_FABRICANTE, 
          DSC_FANTASIA, 
          DSC_RAZAO, 
          STATUS_FABRICANTE, 
          COD_TIPO_FABRICANTE, 
          DTA_ULT_ALTERACAO 
       ) 
    values 
       (
          @TESTE, 
          @DSCFANTASIA, 
          @DSCRAZAO, 
          @STATUSFABRICANTE, 
          @CODTIPOFABRICANTE, 
          @DTAULTALTERACAO 
       ) 
 end 
 else 
 begin 
";
		// Existing rows get only their status and last-change date updated; both names stay as
		// stored.
		sSQL += @" update 
       TB_FABRICANTE 
    set 
       STATUS_FABRICANTE = @STATUSFABRICANTE, 
       DTA_ULT_ALTERACAO = @DTAULTALTERACAO 
    where 
       DSC_FANTASIA = @DSCFANTASIA and 
       COD_TIPO_FABRICANTE = @CODTIPOFABRICANTE 
 end 
 
";
		return sSQL;
	}
	public string SQL_AddParametrosEmLote(string sSQL) {
		sSQL = sSQL.Parametro("CODFABRICANTE", COD_FABRICANTE);
		sSQL = sSQL.Parametro("DSCFANTASIA", DSC_FANTASIA);
		sSQL = sSQL.Parametro("DSCRAZAO", DSC_RAZAO);
		sSQL = sSQL.Parametro("STATUSFABRICANTE", STATUS_FABRICANTE);
		sSQL = sSQL.Parametro("CODTIPOFABRICANTE", COD_TIPO_FABRICANTE);
		sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
		return sSQL;
	}
	/// <summary>
	/// Fills the full marker set, for templates that use every field. Order does not matter for
	/// prefix pairs such as CODORGAO and CODORGAOUF, because of the whole-marker check.
	/// </summary>
	public string SQL_AddParametrosEmLoteCompleto(string sSQL) {
		sSQL = sSQL.Parametro("CODFABRICANTE", COD_FABRICANTE);
		sSQL = sSQL.Parametro("CODINTERNO", COD_INTERNO);
		sSQL = sSQL.Parametro("DSCBAIRRO", DSC_BAIRRO);
		sSQL = sSQL.Parametro("DSCESPECIALISTA", DSC_ESPECIALISTA);
		sSQL = sSQL.Parametro("DSCENDERECO", DSC_ENDERECO);
		sSQL = sSQL.Parametro("DSCFANTASIA", DSC_FANTASIA);
		sSQL = sSQL.Parametro("DSCMUNICIPIO", DSC_MUNICIPIO);
		sSQL = sSQL.Parametro("DSCRAZAO", DSC_RAZAO);
		sSQL = sSQL.Parametro("CODORGAO", COD_ORGAO);
		sSQL = sSQL.Parametro("CODORGAOUF", COD_ORGAOUF);
		sSQL = sSQL.Parametro("NROCEP", NRO_CEP);
		sSQL = sSQL.Parametro("CNPJCPF", CNPJCPF);
		sSQL = sSQL.Parametro("INSCRICAOESTADUAL", INSCRICAO_ESTADUAL);
		sSQL = sSQL.Parametro("DTAVALIDADE", DTA_VALIDADE, true);
		sSQL = sSQL.Parametro("DDDFAX", DDD_FAX);
		sSQL = sSQL.Parametro("NROFAX", NRO_FAX);
		sSQL = sSQL.Parametro("DDDTELEFONE", DDD_TELEFONE);
		sSQL = sSQL.Parametro("NROTELEFONE", NRO_TELEFONE);
		sSQL = sSQL.Parametro("STATUSFABRICANTE", STATUS_FABRICANTE);
		sSQL = sSQL.Parametro("CODTIPOFABRICANTE", COD_TIPO_FABRICANTE);
		sSQL = sSQL.Parametro("FLAGPRECO", FLAG_PRECO);
		sSQL = sSQL.Parametro("FLAGCADASTRO", FLAG_CADASTRO);
		sSQL = sSQL.Parametro("FLAGPEDIDO", FLAG_PEDIDO);
		sSQL = sSQL.Parametro("FLAGCONSIGNADO", FLAG_CONSIGNADO);
		sSQL = sSQL.Parametro("FLAGNOTA", FLAG_NOTA);
		sSQL = sSQL.Parametro("FLAGSISTEMAPRECO", FLAG_SISTEMA_PRECO);
		sSQL = sSQL.Parametro("FLAGSISTEMAPEDIDO", FLAG_SISTEMA_PEDIDO);
		sSQL = sSQL.Parametro("FLAGSISTEMANOTA", FLAG_SISTEMA_NOTA);
		sSQL = sSQL.Parametro("DSCPRECO", DSC_PRECO);
		sSQL = sSQL.Parametro("DSCPEDIDOPROGRAMA", DSC_PEDIDO_PROGRAMA);
		sSQL = sSQL.Parametro("DSCPEDIDOENVIAR", DSC_PEDIDO_ENVIAR);
		sSQL = sSQL.Parametro("DSCPEDIDORECEBER", DSC_PEDIDO_RECEBER);
		sSQL = sSQL.Parametro("DSCNOTA", DSC_NOTA);
		sSQL = sSQL.Parametro("DDDCELULAR", DDD_CELULAR);
		sSQL = sSQL.Parametro("NROCELULAR", NRO_CELULAR);
		sSQL = sSQL.Parametro("NROAGENCIA", NRO_AGENCIA);
		sSQL = sSQL.Parametro("NROCONTA", NRO_CONTA);
		sSQL = sSQL.Parametro("DSCEMAIL", DSC_EMAIL);
		sSQL = sSQL.Parametro("DSCSITE", DSC_SITE);
		sSQL = sSQL.Parametro("UF", UF);
		sSQL = sSQL.Parametro("NROBANCO", NRO_BANCO);
		sSQL = sSQL.Parametro("DTAULTALTERACAO", DTA_ULT_ALTERACAO, true);
		sSQL = sSQL.Parametro("FLAGESTOQUE", FLAG_ESTOQUE);
		sSQL = sSQL.Parametro("FLAGPEDIDOTXT", FLAG_PEDIDO_TXT);
		return sSQL;
	}
	/// <summary>
	/// Pads to 100 so Substring(0, 50) cannot throw on short input, then trims, so '  Acme  ' gives
	/// 'Acme'. Apostrophes are dropped between the SemAcento and TiraAcento calls.
	/// </summary>
	public static string GetDescricao(string sDescricao) {
		sDescricao = Auxiliares.Publicas.objSTR.SemAcento((sDescricao ?? "").PadRight(100).Substring(0, 50).Trim());
		sDescricao = Auxiliares.Publicas.objAUX.TiraAcento(sDescricao.Replace("'", ""));
		return sDescricao;
	}
}
