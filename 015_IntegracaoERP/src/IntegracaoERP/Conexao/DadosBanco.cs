/*
 * Plain settable values for a database connection: sIp, sBanco, sUsuario, sSenha, sPorta,
 * sContrato, plus integer connection and command timeouts.
 */
namespace IntegracaoERP.Conexao
{
	public class DadosBanco
	{
		public string sIp { get; set; }
		public string sBanco { get; set; }
		public string sUsuario { get; set; }
		public string sSenha { get; set; }
		public string sPorta { get; set; }
		public string sContrato { get; set; }
		public int iTimeOutConexao { get; set; }
		public int iTimeOutComando { get; set; }
	}
}
