/*
 * Static helper layer that keeps one set of database objects for the local database and one for
 * the cloud database ("Nuvem"), and runs the e-commerce queries and updates against them. One of
 * the connect methods must run before any query method, because the query methods use the static
 * command, ADO and connection fields directly. When VerBancos reports that both sides are the same
 * database (_bMesmoBco), both sets of fields point to the same objects. Most methods build SQL
 * text from clsComandos or ClassComando templates, fill placeholders with MyExtensions.Parametro
 * or real parameters, run it through GenericSql, and rethrow failures with the method name added
 * to the message.
 */
using clseCommerce.Properties;
using clsBarrasQrCode;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Windows;
using System.Windows.Forms;
using System.Xml;
using clsCorreios;
using System.Drawing.Imaging;
using Conexao;
using Auxiliares;
using static Conexao.ADOSeven;
using Almevik;
using System.Dynamic;

namespace clseCommerce.Classes
{
	/// <summary>
	/// Stateless apart from the static fields below, so every caller in the process shares the same
	/// connections and the same GenericCommand instances; two operations running at once would
	/// overwrite each other's CommandText and Parameters.
	/// </summary>
	class clsPublicas
	{
		/// <summary>
		/// The numeric values 0 to 3 are what the enum stores; the Description text differs from
		/// the member names (spaces instead of underscores), so ParseEnum on a description such as
		/// "PAC MINI" fails and falls back to its default.
		/// </summary>
		public enum enumSimbolosCorreios
		{
			[Description("PAC")]
			PAC = 0,
			[Description("SEDEX HOJE 10 12")]
			SEDEX_HOJE_10_12 = 1,
			[Description("SEDEX")]
			SEDEX = 2,
			[Description("PAC MINI")]
			PAC_MINI = 3
		}

		#region DEFINIÇÕES
		/// <summary>
		/// Result codes: CdOk and CdEr are plain success and failure flags, and CdException is a
		/// separate sentinel kept well outside that range.
		/// </summary>
		public const int CdOk = 1;
		public const int CdEr = 0;
		public const Int32 CdException = -999999;
		public const string MsgOk = "";
		/// <summary>
		/// The GenericSql helpers; ConectarBancoDados creates a new one on every successful call
		/// and stores it here.
		/// </summary>
		public static GenericSql _oAdoNuvem;
		public static GenericSql _oAdoLocal;
		/// <summary>
		/// Shared command objects; every query method clears Parameters and replaces CommandText
		/// before use, so nothing from a previous call carries over.
		/// </summary>
		public static GenericCommand _oComandoNuvem;
		public static GenericCommand _oComandoLocal;
		/// <summary>
		/// Held as Object because VerDadosInicial and GenericDisconnect take the connection by ref
		/// as Object; the code here casts it to SqlConnection when it needs State or
		/// ConnectionString.
		/// </summary>
		public static Object _oConexaoNuvem;
		public static Object _oConexaoLocal;
		public static Conexao.Util.Server _strDadosNuvem;
		public static Conexao.Util.Server _strDadosLocal;
		/// <summary>
		/// True when VerBancos reports that local and cloud are the same database; the connect
		/// methods then alias the cloud fields to the local objects, and the query methods use that
		/// to choose a side.
		/// </summary>
		public static Boolean _bMesmoBco = false;
		/// <summary>
		/// Store code returned by VerDadosInicial in ConectarBancoDados; it replaces
		/// ProPublicas.sCodLoja only when it is non-empty and different.
		/// </summary>
		public static string _MyCodLoja = "";
		/// <summary>
		/// Billing date from drEmpresa["DTA_FATURAMENTO"], converted with DToS, and the UF column
		/// of the same row; both are set only by a successful ConectarBancoDados.
		/// </summary>
		public static string _MyDtFatat = "";
		public static string _MyUF = "";
		#endregion

		#region FUNÇÕES
		/// <summary>
		/// Writes the newly generated tracking codes into the database and into the list view. Each
		/// comma-separated code in sEtiquetasGeradas is given to the first list item that has no
		/// tracking code yet and whose carrier data field matches the label service id. Example:
		/// codes "A1,B2" with three matching untracked items fill the first two and leave the
		/// third. Codes with no matching item are dropped. Returns false when no statement was
		/// built. Errors are rethrown with only the message kept.
		/// </summary>
		public static bool AtualizarEtiquetaBase(eCommerce oeComm, eCommerce.eCommerceAtivos oDadoseCommerce, ListView.ColumnHeaderCollection oColumnHeader, IEnumerable<ListViewItem> oIListView, ServicosEtiquetasPLP oServicosEtiquetas, string sStsTrack)
		{
			bool bResult = false;
			GenericCommand oComando = null;
			GenericSql oAdo = null;
			System.Data.DataTable dtDados = new System.Data.DataTable();

			try
			{
				// Local is used when ConectarEm is Local or both sides are one database; otherwise
				// the cloud objects are used.
				if (oeComm.ConectarEm == Auxiliar.TipoConexao.Local || _bMesmoBco)
				{
					oComando = _oComandoLocal;
					oAdo = _oAdoLocal;
				}
				else if (oeComm.ConectarEm == Auxiliar.TipoConexao.Nuvem || _bMesmoBco)
				{
					oComando = _oComandoNuvem;
					oAdo = _oAdoNuvem;
				}

				// The command is the shared static one, so its old parameters and text must be
				// cleared before the batch is built up by concatenation.
				oComando.Parameters.Clear();
				oComando.CommandText = "";
				string sCommmand = "";
				string sDadostransportadora = "";
				string sDtaOrcamento = "";
				// The code is trimmed where it is used, so "A1, B2" gives "A1" and "B2".
				foreach (string sTrack in oServicosEtiquetas.sEtiquetasGeradas.Split(','))
				{
					foreach (ListViewItem oItem in oIListView)
					{
						// Only items still without a tracking code can receive one; this also
						// keeps a single code from being given to two items.
						if (oItem.SubItems[oColumnHeader["nro_track"].Index].Text == string.Empty)
						{
							sDadostransportadora = oItem.SubItems[oColumnHeader["dados_transportadora"].Index].Text;
							// Takes the "|"-separated field at position 2 of the carrier data
							// column, which is compared with the service id of this label batch.
							sDadostransportadora = Auxiliares.Publicas.objSTR.RetString(sDadostransportadora, "|", 2);
							if (sDadostransportadora == oServicosEtiquetas.lidServico.ToString())
							{
								// UpdateEtiquetaeCommerce is called with sStsTrack; each
								// placeholder is then replaced in the text, so the statement
								// carries literal values rather than SqlParameters.
								sCommmand = clsComandos.UpdateEtiquetaeCommerce(sStsTrack, null);
								sDtaOrcamento = oItem.SubItems[oColumnHeader["dta_orcamento"].Index].Text;
								sCommmand = MyExtensions.Parametro(sCommmand, "codloja", Almevik.ProPublicas.sCodLoja);
								sCommmand = MyExtensions.Parametro(sCommmand, "nroorcamento", oItem.SubItems[oColumnHeader["nro_orcamento"].Index].Text);
								sCommmand = MyExtensions.Parametro(sCommmand, "dtaorcamento", sDtaOrcamento);
								sCommmand = MyExtensions.Parametro(sCommmand, "nroecommerce", oItem.SubItems[oColumnHeader["nro_ecommerce"].Index].Text);
								sCommmand = MyExtensions.Parametro(sCommmand, "nrotrack", sTrack.Trim());
								sCommmand = MyExtensions.Parametro(sCommmand, "codecommerce", oDadoseCommerce.Codigo);
								// Statements are appended into one batch that runs once after both
								// loops, so the whole set of codes is written in a single
								// execution.
								oComando.CommandText += sCommmand;
								// Writing the code into the item makes the empty-track test fail
								// for it on the next outer pass, so the next code moves on to
								// another item.
								oItem.SubItems[oColumnHeader["nro_track"].Index].Text = sTrack.Trim();
								// Stops after the first match so one tracking code updates exactly
								// one order.
								break;
							}
						}
					}
				}

				// Nothing is executed when no code matched, and bResult stays false.
				if (oComando.CommandText != string.Empty)
				{
					bResult = oAdo.GenericExecSqlNonQuery(oComando, true, false, true, true);
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"{nameof(AtualizarEtiquetaBase)}: \n{ex.Message}");
			}

			return bResult;
		}

		/// <summary>
		/// Links every list item that already has a tracking code but no PLP id to the PLP lIdePLP,
		/// both in the database and in the list view. Items without a track, or already in a PLP,
		/// are left alone. Like AtualizarEtiquetaBase, it builds one concatenated batch on the
		/// shared command and runs it once, returning false when nothing qualified.
		/// </summary>
		public static bool AtualizarPLPBase(eCommerce oeComm, eCommerce.eCommerceAtivos oDadoseCommerce, ListView.ColumnHeaderCollection oColumnHeader, IEnumerable<ListViewItem> oIListView, long lIdePLP, string sStsTrack)
		{
			bool bResult = false;
			GenericCommand oComando = null;
			GenericSql oAdo = null;
			System.Data.DataTable dtDados = new System.Data.DataTable();

			try
			{
				if (oeComm.ConectarEm == Auxiliar.TipoConexao.Local || _bMesmoBco)
				{
					oComando = _oComandoLocal;
					oAdo = _oAdoLocal;
				}
				else if (oeComm.ConectarEm == Auxiliar.TipoConexao.Nuvem || _bMesmoBco)
				{
					oComando = _oComandoNuvem;
					oAdo = _oAdoNuvem;
				}

				oComando.Parameters.Clear();
				oComando.CommandText = "";
				string sCommmand = "";
				string sDtaOrcamento = "";
				foreach (ListViewItem oItem in oIListView)
				{
					// Both conditions are needed: a PLP can only hold labelled items, and an item
					// with an ide_plp value has already been closed into one.
					if (oItem.SubItems[oColumnHeader["nro_track"].Index].Text != string.Empty &&
						oItem.SubItems[oColumnHeader["ide_plp"].Index].Text == string.Empty)
					{
						sCommmand = clsComandos.UpdatePLPeCommerce();
						sDtaOrcamento = oItem.SubItems[oColumnHeader["dta_orcamento"].Index].Text;
						sCommmand = MyExtensions.Parametro(sCommmand, "codloja", Almevik.ProPublicas.sCodLoja);
						sCommmand = MyExtensions.Parametro(sCommmand, "nroorcamento", oItem.SubItems[oColumnHeader["nro_orcamento"].Index].Text);
						sCommmand = MyExtensions.Parametro(sCommmand, "dtaorcamento", sDtaOrcamento);
						sCommmand = MyExtensions.Parametro(sCommmand, "nroecommerce", oItem.SubItems[oColumnHeader["nro_ecommerce"].Index].Text);
						sCommmand = MyExtensions.Parametro(sCommmand, "codecommerce", oDadoseCommerce.Codigo);
						sCommmand = MyExtensions.Parametro(sCommmand, "ideplp", lIdePLP.ToString().Trim());
						oComando.CommandText += sCommmand;
						// Updating the item keeps the list view in step with the database without
						// reloading it.
						oItem.SubItems[oColumnHeader["ide_plp"].Index].Text = lIdePLP.ToString();
					}
				}

				// Filled after the loop over the whole batch, so every statement in it gets the
				// same closing timestamp from one DateTime.Now.
				oComando.CommandText = MyExtensions.Parametro(oComando.CommandText, "dtahrafechamentoplp", Auxiliares.Publicas.objDATA.DToST(DateTime.Now));

				if (oComando.CommandText != string.Empty)
				{
					bResult = oAdo.GenericExecSqlNonQuery(oComando, true, false, true, true);
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"{nameof(AtualizarPLPBase)}: \n{ex.Message}");
			}

			return bResult;
		}

		/// <summary>
		/// Parses the connection string with SqlConnectionStringBuilder and removes the Password
		/// key, so it can go into the log; server, database and user settings stay in the text.
		/// </summary>
		private static string ConnectionStringSemSenha(SqlConnection oConn)
		{
			SqlConnectionStringBuilder oBuilder = new SqlConnectionStringBuilder(oConn.ConnectionString);
			oBuilder.Remove("Password");
			return oBuilder.ConnectionString;
		}

		/// <summary>
		/// Opens or reuses the connection for tpConexao and stores it in the static fields. A
		/// cached connection is reused as is when it is still open. Otherwise VerDadosInicial
		/// resolves the server and connects, filling sServer, oConn and _MyCodLoja by ref. On
		/// success it also refreshes the store code, billing date and UF. Errors are shown through
		/// onDisplayMessage and reported as false, not thrown.
		/// </summary>
		public static bool ConectarBancoDados(eCommerce oeComm, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Local)
		{
			Object oConn = null;
			GenericCommand oComando = null;
			GenericSql oAdo = null;
			Conexao.Util.Server sServer = new Conexao.Util.Server();
			bool bResult = false;
			bool bComStatus = true;

			try
			{
				// Refreshed on every call, so the choice between one and two databases follows the
				// current configuration.
				_bMesmoBco = ProPublicas.VerBancos();

				oConn = new SqlConnection();
				oComando = new GenericCommand();
				sServer = new Conexao.Util.Server();

				// A same-database setup always goes through the local cache, even when the cloud
				// side was asked for.
				if (tpConexao == Auxiliar.TipoConexao.Local || _bMesmoBco)
				{
					if (_oConexaoLocal != null)
					{
						oConn = _oConexaoLocal;
						oComando = _oComandoLocal;
						sServer = _strDadosLocal;
					}
				}
				else if (_oConexaoNuvem != null)
				{
					oConn = _oConexaoNuvem;
					oComando = _oComandoNuvem;
					sServer = _strDadosNuvem;
				}

				// A new, unopened SqlConnection or a cached one that was closed both go through
				// VerDadosInicial; only an already open one skips it.
				if ((oConn as SqlConnection).State != ConnectionState.Open)
				{
					// A new Server object is passed so that VerDadosInicial fills it from scratch
					// instead of reusing cached settings.
					sServer = new Conexao.Util.Server();
					bResult = ProPublicas.VerDadosInicial(oeComm.Tela, ref sServer, ref oConn, false, false, ref _MyCodLoja, ref bComStatus, false, false, tpConexao, false);
				}
				else
				{
					bResult = true;
				}

				oAdo = new GenericSql();
				if (bResult)
				{
					//Estava comparando sCodLoja nulo e FAZIA QUE NÃO CARREGASSE AS CONFIG DO LOJISTA
					Almevik.ProPublicas.sCodLoja = Almevik.ProPublicas.sCodLoja ?? "";
					if (!string.IsNullOrEmpty(_MyCodLoja) && _MyCodLoja != Almevik.ProPublicas.sCodLoja)
					{
						Almevik.ProPublicas.sCodLoja = _MyCodLoja;
					}
					// Casting to DateTime throws if DTA_FATURAMENTO is DBNull; the catch then
					// reports the failure and returns false even though the connection opened.
					_MyDtFatat = Auxiliares.Publicas.objDATA.DToS((System.DateTime)Auxiliares.Publicas.drEmpresa["DTA_FATURAMENTO"]);
					_MyUF = Auxiliares.Publicas.drEmpresa["UF"].ToString();

					// Both blocks run when _bMesmoBco is true, so both field sets then share the
					// same connection, command and GenericSql objects.
					if (tpConexao == Auxiliar.TipoConexao.Local || _bMesmoBco)
					{
						_oConexaoLocal = oConn;
						_oComandoLocal = oComando;
						_oComandoLocal.Connection = oConn;
						_strDadosLocal = sServer;
						_oAdoLocal = oAdo;
					}
					if (tpConexao == Auxiliar.TipoConexao.Nuvem || _bMesmoBco)
					{
						_oConexaoNuvem = oConn;
						_oComandoNuvem = oComando;
						_oComandoNuvem.Connection = oConn;
						_strDadosNuvem = sServer;
						_oAdoNuvem = oAdo;
					}
				}
				// Logged with the password removed; this line runs only when no exception
				// happened, while the finally line always records success or failure with the
				// connection type and the same-database flag.
				eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + $"{nameof(ConectarBancoDados)}" + ": " + ConnectionStringSemSenha(oConn as SqlConnection));
			}
			catch (Exception ex)
			{
				bResult = false;
				oeComm.onDisplayMessage($"ConectarBancoDados\n{ex.Message}", true);
			}
			finally
			{
				eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + $"{nameof(ConectarBancoDados)}" + ": " +
						(bResult ? "CONECTADO AO BANCO DE DADOS" : "ERRO AO CONECTAR A BASE DE DADOS")
						+ " - " + tpConexao + " - " + _bMesmoBco);
			}

			return bResult;
		}
		/// <summary>
		/// Hashes the ASCII bytes of input with MD5 and returns the 16-byte digest as 32 uppercase
		/// hex characters ("X2" turns byte 10 into "0A"). Characters outside ASCII are encoded as
		/// '?' before hashing, so different non-ASCII inputs can give the same hash.
		/// </summary>
		public static string CreateMD5(string input)
		{
			// Use input string to calculate MD5 hash
			using (MD5 md5 = MD5.Create())
			{
				byte[] inputBytes = System.Text.Encoding.ASCII.GetBytes(input);
				byte[] hashBytes = md5.ComputeHash(inputBytes);

				// Convert the byte array to hexadecimal string
				StringBuilder sb = new StringBuilder();
				for (int i = 0; i < hashBytes.Length; i++)
				{
					sb.Append(hashBytes[i].ToString("X2"));
				}
				return sb.ToString();
			}
		}
		/// <summary>
		/// Always builds fresh local objects, replacing any earlier ones without disconnecting
		/// them, then connects through VerDadosInicial, which may also update ProPublicas.sCodLoja
		/// by ref. The command is bound to the connection only on success. Errors are shown with a
		/// "VTEX" prefix and give false.
		/// </summary>
		public static bool  ConectarBaseDadosLocal(eCommerce oeComm)
        {
            bool bResult = false;
            bool bComStatus = true;
            try
            {
                _oConexaoLocal = new SqlConnection();
                _oComandoLocal = new GenericCommand();
                _oAdoLocal = new GenericSql();
                _strDadosLocal = new Conexao.Util.Server();
                _bMesmoBco = Almevik.ProPublicas.VerBancos();
                bResult = Almevik.ProPublicas.VerDadosInicial(oeComm.Tela, ref _strDadosLocal, ref _oConexaoLocal, false, false, ref Almevik.ProPublicas.sCodLoja, ref bComStatus, false, false, Auxiliar.TipoConexao.Local, false);
                if (bResult)
                {
                    _oComandoLocal.Connection = (SqlConnection)_oConexaoLocal;
                }
				eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + $"{nameof(ConectarBaseDadosLocal)}" + ": " + ConnectionStringSemSenha(_oConexaoLocal as SqlConnection));
            }
            catch (Exception ex)
            {
                oeComm.onDisplayMessage($"VTEX\n{ex.Message}",true);
            }
            finally
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + $"{nameof(ConectarBaseDadosLocal)}" + ": " +
					(bResult ? "CONECTADO AO BANCO DE DADOS" : "ERRO AO CONECTAR A BASE DE DADOS (LOCAL)"));
			}

            return bResult;
        }

		/// <summary>
		/// For separate databases it builds and connects fresh cloud objects just as
		/// ConectarBaseDadosLocal does for the local side. For one shared database it only copies
		/// the local fields, so ConectarBaseDadosLocal must have run first or the cloud fields
		/// become null.
		/// </summary>
		public static bool ConectarBaseDadosNuvem(eCommerce oeComm)
		{
			bool bResult = false;
			bool bComStatus = true;
			try
			{
				_bMesmoBco = Almevik.ProPublicas.VerBancos();
				if (!_bMesmoBco)
				{
					_oConexaoNuvem = new SqlConnection();
					_oComandoNuvem = new GenericCommand();
					_oAdoNuvem = new GenericSql();
					_strDadosNuvem = new Conexao.Util.Server();
					bResult = Almevik.ProPublicas.VerDadosInicial(oeComm.Tela, ref _strDadosNuvem, ref _oConexaoNuvem, false, false, ref Almevik.ProPublicas.sCodLoja, ref bComStatus, false, false, Auxiliar.TipoConexao.Nuvem, false); 
					if (bResult)
					{
						_oComandoNuvem.Connection = (SqlConnection)_oConexaoNuvem;
					}
					eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + $"{nameof(ConectarBaseDadosNuvem)}" + ": " + ConnectionStringSemSenha(_oConexaoNuvem as SqlConnection));
				}
				else
				{
					_oConexaoNuvem = _oConexaoLocal;
					_oComandoNuvem = _oComandoLocal;
					_oAdoNuvem = _oAdoLocal;
					_strDadosNuvem = _strDadosLocal;

					// Reported as connected without checking the state of the shared local
					// connection.
					bResult = true;
					eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + $"{nameof(ConectarBaseDadosNuvem)}" + ": " + "MESMO BANCO NUVEM E LOCAL");
				}
			}
            catch (Exception ex)
            {
                oeComm.onDisplayMessage($"VTEX\n{ex.Message}", true);
			}
			finally
			{
				eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + $"{nameof(ConectarBaseDadosNuvem)}" + ": " +
					(bResult ? "CONECTADO AO BANCO DE DADOS" : "ERRO AO CONECTAR A BASE DE DADOS (NUVEM)"));
			}

			return bResult;
		}

		/// <summary>
		/// Returns true when the contact type code sCodigo exists. An empty code throws before any
		/// query runs.
		/// </summary>
		public static bool ContatoPadrao(string sCodigo)
		{            
			GenericCommand oComando;
			GenericSql oAdo;
			System.Data.DataTable dtDados = null;
			System.Exception oErro = null;
			Boolean blnTemContato = false;
			try
			{
				if (sCodigo == string.Empty)
					throw new Exception("Código do Contato não Informado !");
				oComando = new GenericCommand();
				// Uses the cloud objects when the cloud command's connection is open, and falls
				// back to the local objects otherwise; this needs _oComandoNuvem to have been set
				// by a connect method.
				if ((_oComandoNuvem.Connection as SqlConnection).State == ConnectionState.Open)
				{
					oComando = _oComandoNuvem;
					oAdo = _oAdoNuvem;
				}
				else
				{
					oComando = _oComandoLocal;
					oAdo = _oAdoLocal;
				}

				oComando.Parameters.Clear();
				oComando.CommandText = ClassComando.SelectVerificaTipoContato();
				// Passed as a real SqlParameter, unlike the placeholder substitution used in the
				// list-view updates.
				oComando.Parameters.AddWithValue("@CODTIPOCONTATO", sCodigo);
				if (oAdo.GenericReadSql(ref dtDados, oComando, "TB_TIPO_CONTATO", ref oErro, true))
				{
					if (dtDados != null && dtDados.Rows.Count > 0)
					{
						blnTemContato = true;
					}
				}
			}
			catch (Exception ex)
			{
				blnTemContato = false;
				throw new Exception("Erro ContatoPadrao: \n" + ex.Message);
			}
			return blnTemContato;
		}

		/// <summary>
		/// Reads, deletes or writes the carrier configuration rows of one section, chosen by
		/// sFuncao: "D" deletes, "R" reads, "W" inserts. The section name always gets
		/// "_TRANSPORTADORAS" appended, so "X" becomes "X_TRANSPORTADORAS". Only "R" fills the
		/// returned table; "D", "W" and any other code return an empty table. Errors throw with the
		/// method name, and the table is not returned.
		/// </summary>
		public static System.Data.DataTable DadosConfiguracaoTransportadoras(string sSecao, List<eCommerce.DadosTransportador> oDados, string sFuncao, eCommerce oeComm)
		{
			GenericCommand oComando = null;
			GenericSql oAdo = null;
			System.Data.DataTable dtDados = null;
			System.Exception oErro = null;
			dtDados = new System.Data.DataTable();

			try
			{
				sSecao += "_TRANSPORTADORAS";
				if (oeComm.ConectarEm == Auxiliar.TipoConexao.Local || _bMesmoBco)
				{
					oComando = _oComandoLocal;
					oAdo = _oAdoLocal;
				}
				else if (oeComm.ConectarEm == Auxiliar.TipoConexao.Nuvem || _bMesmoBco)
				{
					oComando = _oComandoNuvem;
					oAdo = _oAdoNuvem;
				}

				oComando.Parameters.Clear();
				switch (sFuncao)
				{
					case "D":
						oComando.CommandText = clsComandos.DeleteConfiguracao(Almevik.ProPublicas.sCodLoja, sSecao, "");
						oComando.CommandText = MyExtensions.Parametro(oComando.CommandText, "flgtipo", "1");
						oComando.CommandText = MyExtensions.Parametro(oComando.CommandText, "codterminal", "");
						// The same two values are also applied with the extra true argument for
						// the "sflgtipo" and "scodterminal" placeholders of the delete template.
						oComando.CommandText = MyExtensions.Parametro(oComando.CommandText, "sflgtipo", "1", true);
						oComando.CommandText = MyExtensions.Parametro(oComando.CommandText, "scodterminal", "", true);
						oAdo.GenericExecSqlNonQuery(oComando, true, false, true, true);
						break;
					case "R":
						oComando.CommandText = clsComandos.SelectConfiguracao(Almevik.ProPublicas.sCodLoja, sSecao);
						oAdo.GenericReadSql(ref dtDados, oComando, "TB_CONFIGURACAO", ref oErro, true);
						break;
					case "W":
						{
							string sCommand = "";
							string sCommandImagem = "";
							oComando.CommandText = "";
							foreach (eCommerce.DadosTransportador oTransportador in oDados)
							{
								// A fresh template for each carrier, because Parametro
								// substitutions are made directly into the text.
								sCommand = clsComandos.InsertConfiguracao(Almevik.ProPublicas.sCodLoja, sSecao);
								if (!string.IsNullOrEmpty(oTransportador.ImagemCorreios))
								{
									// The image row is copied from the template before sCommand
									// has its placeholders filled, so the same insert shape can
									// take the image key and value.
									sCommandImagem = sCommand;
								}
								else
								{
									sCommandImagem = "";
								}
								sCommand = MyExtensions.Parametro(sCommand, "dscchave", "ECOMM_CODSERV_" + oTransportador.CodigoeCommerce);
								// Example: CodigoeCommerce "7", CodigoCorreios "X1", NomeCorreios
								// "PAC" and idServicoCorreios 55 give key "ECOMM_CODSERV_7" with
								// value "X1-PAC-55".
								sCommand = MyExtensions.Parametro(sCommand, "dscvalor", oTransportador.CodigoCorreios + "-" + oTransportador.NomeCorreios + "-" + oTransportador.idServicoCorreios.ToString());
								sCommand = MyExtensions.Parametro(sCommand, "flgtipo", "1");
								sCommand = MyExtensions.Parametro(sCommand, "codterminal", "");
								sCommand = MyExtensions.Parametro(sCommand, "codusuariosistema", Almevik.ProPublicas.sUser);
								oComando.CommandText += sCommand;
								// The image row is added only for carriers with a non-empty
								// ImagemCorreios, under key "ECOMM_IMGSIMBOLO_" plus the
								// e-commerce code.
								if (sCommandImagem != "")
								{
									sCommandImagem = MyExtensions.Parametro(sCommandImagem, "dscchave", "ECOMM_IMGSIMBOLO_" + oTransportador.CodigoeCommerce);
									sCommandImagem = MyExtensions.Parametro(sCommandImagem, "dscvalor", oTransportador.ImagemCorreios);
									sCommandImagem = MyExtensions.Parametro(sCommandImagem, "flgtipo", "1");
									sCommandImagem = MyExtensions.Parametro(sCommandImagem, "codterminal", "");
									sCommandImagem = MyExtensions.Parametro(sCommandImagem, "codusuariosistema", Almevik.ProPublicas.sUser);
									oComando.CommandText = oComando.CommandText + "\n" + sCommandImagem;
								}
							}
							// With an empty oDados list nothing runs.
							if (oComando.CommandText != string.Empty)
							{
								oAdo.GenericExecSqlNonQuery(oComando, true, false, true, true);
							}
							break;
						}
				}
			}
			catch (Exception ex)
			{
				dtDados = null;
				throw new Exception($"{nameof(DadosConfiguracaoTransportadoras)}: \n{ex.Message}");
			}

			return dtDados;
		}

		/// <summary>
		/// Runs a query on the connection already attached to oComando, using a new GenericSql.
		/// Returns null, not an empty table, when the read reports failure or gives no rows, so
		/// callers test for null. Exceptions are rethrown unchanged.
		/// </summary>
		public static System.Data.DataTable ExecSQL(GenericCommand oComando)
		{
			GenericSql oAdo = null;
			Exception oErro = null;
			System.Data.DataTable dtDados = null;

			try
			{
				dtDados = null;

				oAdo = new GenericSql();
				if (!oAdo.GenericReadSql(ref dtDados, oComando, "TB_DADOS_RESULT", ref oErro, true) || dtDados == null || dtDados.Rows.Count < 1)
				{
					dtDados = null;
				}
			}
			catch (Exception)
			{
				dtDados = null;
				throw;
			}
			return dtDados;
		}

		/// <summary>
		/// Closes the connection of the chosen side, or both sides when VerBancos reports one
		/// shared database. Errors during disconnect are swallowed, so this never throws.
		/// </summary>
		public static void DesconectarBancoDados(Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Local)
		{
			try
			{
				_bMesmoBco = Almevik.ProPublicas.VerBancos();
				if (tpConexao == Auxiliar.TipoConexao.Local || _bMesmoBco)
				{
					if (_oAdoLocal != null && _oConexaoLocal != null)
					{
						// Passed by ref, so GenericDisconnect can change the static field itself.
						_oAdoLocal.GenericDisconnect(ref _oConexaoLocal);
					}
				}
				if (tpConexao == Auxiliar.TipoConexao.Nuvem || _bMesmoBco)
				{
					if (_oAdoNuvem != null && _oConexaoNuvem != null)
					{
						_oAdoNuvem.GenericDisconnect(ref _oConexaoNuvem);
					}
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Disconnects only the local side, without checking _bMesmoBco; with one shared database
		/// this also affects the aliased cloud fields.
		/// </summary>
		public static void DesconectarBaseDadosLocal()
        {
            try
            {
                if (_oAdoLocal != null && _oConexaoLocal != null)
                {
                    _oAdoLocal.GenericDisconnect(ref _oConexaoLocal);
                }
            }
            catch (Exception)
            {
            }
        }

        public static void DesconectarBaseDadosNuvem()
        {
            try
            {
                if (_oAdoNuvem != null && _oConexaoNuvem != null)
                {
                    _oAdoNuvem.GenericDisconnect(ref _oConexaoNuvem);
                }
            }
            catch (Exception)
            {
            }
        }

        public static bool GetIntegracoes(ref System.Data.DataTable dtAtivos, string sStatus, Auxiliar.TipoConexao tpConexao)
        {
            List<string> sCampos = new List<string>();
            List<object> oValor = new List<object>();
            string sSelect = string.Empty;
            bool bRetorno = false;
            dtAtivos = null;
            try
            {
                sCampos.Add("@codloja");
                oValor.Add(Almevik.ProPublicas.sCodLoja);
                if (!string.IsNullOrEmpty(sStatus))
                {
                    sCampos.Add("@statusecommerce");
                    oValor.Add(sStatus);
                }
                dtAtivos = Almevik.ProPublicas.GetTableTpConexao(Almevik.StringConexao.SelecteCommerceConfig(!string.IsNullOrEmpty(sStatus)? "S;": ""), sCampos, oValor, ref sSelect, tpConexao);
                bRetorno = dtAtivos != null && dtAtivos.Rows.Count > 0;
            }
            catch (Exception ex)
            {
                bRetorno = false;
                dtAtivos = null;
                throw new Exception(SetMensagem($"{nameof(GetIntegracoes)}: \n{ex.Message}", ""));
            }            
            return bRetorno;
        }
                
		/// <summary>
		/// Parses value as a member of T, ignoring case, and returns defaultvalue on any failure,
		/// including null or an unknown name. Example: "sedex" gives SEDEX. A numeric string such
		/// as "9" parses even with no member of that value, because Enum.Parse accepts numbers.
		/// </summary>
		public static T ParseEnum<T>(string value, T defaultvalue)
		{
			try
			{
				return (T)Enum.Parse(typeof(T), value, true);
			}
			catch (Exception)
			{
				return defaultvalue;
			}
		}

		/// <summary>
		/// Looks up a client by CNPJ/CPF and returns the first row's cod_cliente and cod_consumidor
		/// through the ref arguments. Both are cleared first, so a miss or an exception never
		/// leaves values from earlier calls. Uses the cloud objects for separate databases and the
		/// local ones otherwise.
		/// </summary>
		public static bool PegaCodigoClienteConsumidorFromCNPJCPF(ref string sCodigo, ref string sCodigoConsumidor, string sCNPJCPF)
		{
			System.Data.DataTable _dsEcomm;
			System.Exception oErro = null;
			Boolean blnTemCliente = false;
			try
			{
				sCodigo = "";
				sCodigoConsumidor = "";
				_dsEcomm = new System.Data.DataTable();
				if (!_bMesmoBco)
				{
					_oComandoNuvem.Parameters.Clear();
					_oComandoNuvem.CommandText = clsComandos.SelectCodigoClienteConsumidorFromCNPJCPF();
					_oComandoNuvem.Parameters.AddWithValue("@cnpjcpf", sCNPJCPF);
					_oAdoNuvem.GenericReadSql(ref _dsEcomm, _oComandoNuvem, "TB_CLIENTE", ref oErro, true);
				}
				else
				{
					_oComandoLocal.Parameters.Clear();
					_oComandoLocal.CommandText = clsComandos.SelectCodigoClienteConsumidorFromCNPJCPF();
					_oComandoLocal.Parameters.AddWithValue("@cnpjcpf", sCNPJCPF);
					_oAdoLocal.GenericReadSql(ref _dsEcomm, _oComandoLocal, "TB_CLIENTE", ref oErro, true);
				}
				if (_dsEcomm != null && _dsEcomm.Rows.Count > 0)
				{
					sCodigo = _dsEcomm.Rows[0]["cod_cliente"].ToString();
					sCodigoConsumidor = _dsEcomm.Rows[0]["cod_consumidor"].ToString();
					blnTemCliente = true;
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Erro PegaCodigoClienteFromCNPJCPF: \n" + ex.Message);
			}
			return blnTemCliente;
		}
		/// <summary>
		/// Finds a client by a contact matched on sEmail and returns the first row's cod_cliente
		/// and ns_contato. The value is sent wrapped in "%" characters, which act as wildcards if
		/// the query compares it with LIKE, so several contacts can match and only the first is
		/// used.
		/// </summary>
		public static bool PegaCodigoClienteFromEmail(ref string sCodigo, ref string sNsContato, string sEmail)
		{
			System.Data.DataTable _dsEcomm;
			System.Exception oErro = null;
			Boolean blnTemCliente = false;
			try
			{
				sCodigo = "";
				sNsContato = "";
				_dsEcomm = new System.Data.DataTable();
				if (!_bMesmoBco)
				{
					_oComandoNuvem.Parameters.Clear();
					_oComandoNuvem.CommandText = clsComandos.SelectCodigoClienteFromEmail();
					_oComandoNuvem.Parameters.AddWithValue("@nomecontato", "%" + sEmail + "%");
					_oAdoNuvem.GenericReadSql(ref _dsEcomm, _oComandoNuvem, "TB_CONTATO", ref oErro, true);
				}
				else
				{
					_oComandoLocal.Parameters.Clear();
					_oComandoLocal.CommandText = clsComandos.SelectCodigoClienteFromEmail();
					_oComandoLocal.Parameters.AddWithValue("@nomecontato", "%" + sEmail + "%");
					_oAdoLocal.GenericReadSql(ref _dsEcomm, _oComandoLocal, "TB_CONTATO", ref oErro, true);
				}
				if (_dsEcomm != null && _dsEcomm.Rows.Count > 0)
				{
					sCodigo = _dsEcomm.Rows[0]["cod_cliente"].ToString();
					sNsContato = _dsEcomm.Rows[0]["ns_contato"].ToString();
					blnTemCliente = true;
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Erro PegaCodigoClienteFromEmail: \n" + ex.Message);
			}
			return blnTemCliente;
		}

		/// <summary>
		/// Returns through sCodConsumidor the CODIGO column of the first row from
		/// SelectCodigoConsumidor, which has no parameters. Always uses the cloud objects; with one
		/// shared database these are the local ones.
		/// </summary>
		public static bool PegaCodigoConsumidor(ref string sCodConsumidor)
		{
			System.Data.DataTable _dsEcomm;
			System.Exception oErro = null;
			Boolean blnTemCliente = false;
			try
			{
				sCodConsumidor = "";
				_oComandoNuvem.Parameters.Clear();
				_oComandoNuvem.CommandText = clsComandos.SelectCodigoConsumidor();
				_dsEcomm = new System.Data.DataTable();
				if (_oAdoNuvem.GenericReadSql(ref _dsEcomm, _oComandoNuvem, "TB_CONSUMIDOR_SEC", ref oErro, true))
				{
					if (_dsEcomm != null && _dsEcomm.Rows.Count > 0)
					{
						sCodConsumidor = _dsEcomm.Rows[0]["CODIGO"].ToString();
						blnTemCliente = true;
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Erro PegaCodigoConsumidor: \n" + ex.Message);
			}
			return blnTemCliente;
		}

		/// <summary>
		/// Reads the sequence row for a terminal, store and type. Only type "O" produces a value,
		/// NRO_SEQUENCIAL padded with '0' to length 7 by PadL; any other type returns "" even when
		/// the row exists.
		/// </summary>
		public static string PegaOrcamento(string sTerminal, string sTipo)
		{
			System.Data.DataTable _dsEcomm;
			System.Exception oErro = null;
			string sOrcamento = "";
			try
			{
				_dsEcomm = new System.Data.DataTable();
				_oComandoLocal.Parameters.Clear();
				_oComandoLocal.CommandText = StringConexao.SelectNroSequencial(sTerminal, Almevik.ProPublicas.sCodLoja, sTipo);
				if (_oAdoLocal.GenericReadSql(ref _dsEcomm, _oComandoLocal, "TB_NUMERO_SEQ", ref oErro, true))
				{
					if (_dsEcomm != null && _dsEcomm.Rows.Count > 0)
					{
						if (sTipo == "O")
						{
							sOrcamento = Auxiliares.Publicas.objSTR.PadL(_dsEcomm.Rows[0]["NRO_SEQUENCIAL"].ToString(), 7, '0');
						}
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception("Erro PegaOrcamento: \n" + ex.Message);
			}
			return sOrcamento;
		}

		/// <summary>
		/// Loads orders for label generation from the local database only. The filter in oSF shapes
		/// the SQL, and the store and e-commerce codes are placed into it as text. The table is
		/// returned as GenericReadSql left it, without a row check, so callers must handle an empty
		/// result.
		/// </summary>
		public static System.Data.DataTable PegaPedidosParaEtiqueta(eCommerce.eCommerceAtivos oDadoseCommerce, clsServicosFiltro oSF)
		{
			System.Data.DataTable _dsEcomm = null;
			System.Exception oErro = null;

			try
			{
				_dsEcomm = new System.Data.DataTable();
				_oComandoLocal.Parameters.Clear();
				_oComandoLocal.CommandText = clsComandos.SelectVendasCorreios(oSF);
				_oComandoLocal.CommandText = MyExtensions.Parametro(_oComandoLocal.CommandText, "codloja", Almevik.ProPublicas.sCodLoja);
				_oComandoLocal.CommandText = MyExtensions.Parametro(_oComandoLocal.CommandText, "codecommerce", oDadoseCommerce.Codigo);
				_oAdoLocal.GenericReadSql(ref _dsEcomm, _oComandoLocal, "TB_ECOMC_PARA_ETIQUETAS", ref oErro, true);
			}
			catch (Exception ex)
			{
				throw new Exception("Erro PegaPedidosParaEtiqueta: \n" + ex.Message);
			}
			return _dsEcomm;
		}

		/// <summary>
		/// Same flow as PegaPedidosParaEtiqueta, but with the product-level query, returning the
		/// order items for the same filter.
		/// </summary>
		public static System.Data.DataTable PegaPedidosProdutosParaEtiqueta(eCommerce.eCommerceAtivos oDadoseCommerce, clsServicosFiltro oSF)
		{
			System.Data.DataTable _dsEcomm = null;
			System.Exception oErro = null;

			try
			{
				_dsEcomm = new System.Data.DataTable();
				_oComandoLocal.Parameters.Clear();
				_oComandoLocal.CommandText = clsComandos.SelectVendasProdutosCorreios(oSF);
				_oComandoLocal.CommandText = MyExtensions.Parametro(_oComandoLocal.CommandText, "codloja", Almevik.ProPublicas.sCodLoja);
				_oComandoLocal.CommandText = MyExtensions.Parametro(_oComandoLocal.CommandText, "codecommerce", oDadoseCommerce.Codigo);
				_oAdoLocal.GenericReadSql(ref _dsEcomm, _oComandoLocal, "TB_ECOMD", ref oErro, true);
			}
			catch (Exception ex)
			{
				throw new Exception("Erro PegaPedidosProdutosParaEtiqueta: \n" + ex.Message);
			}
			return _dsEcomm;
		}

		/// <summary>
		/// Loads the PLPs available for printing from the local database with the same filter and
		/// placeholders as the label queries.
		/// </summary>
		public static System.Data.DataTable PegaPLPsParaImpressao(eCommerce.eCommerceAtivos oDadoseCommerce, clsServicosFiltro oSF)
		{
			System.Data.DataTable _dsEcomm = null;
			System.Exception oErro = null;

			try
			{
				_dsEcomm = new System.Data.DataTable();
				_oComandoLocal.Parameters.Clear();
				_oComandoLocal.CommandText = clsComandos.SelectPLP(oSF);
				_oComandoLocal.CommandText = MyExtensions.Parametro(_oComandoLocal.CommandText, "codloja", Almevik.ProPublicas.sCodLoja);
				_oComandoLocal.CommandText = MyExtensions.Parametro(_oComandoLocal.CommandText, "codecommerce", oDadoseCommerce.Codigo);
				_oAdoLocal.GenericReadSql(ref _dsEcomm, _oComandoLocal, "TB_PLPs_IMPRESSAO", ref oErro, true);
			}
			catch (Exception ex)
			{
				throw new Exception("Erro PegaPLPsParaImpressao: \n" + ex.Message);
			}
			return _dsEcomm;
		}

		/// <summary>
		/// Runs a non-query on the connection already attached to oComando, through a new
		/// GenericSql. The second flag passed is false here while the batch updates in this class
		/// pass true. Exceptions are rethrown unchanged.
		/// </summary>
		public static bool PutSQL(GenericCommand oComando)
		{
			GenericSql oAdo = null;
			bool blnTemRetorno = false;

			try
			{
				oAdo = new GenericSql();
				blnTemRetorno = oAdo.GenericExecSqlNonQuery(oComando, false, false, true, true);
			}
			catch (Exception)
			{
				blnTemRetorno = false;
				throw;
			}
			return blnTemRetorno;
		}

		/// <summary>
		/// Replaces every "%1" in sMsg with sArg (a null sArg simply removes it); TrimEnd with an
		/// empty char array trims trailing whitespace. Example: "Erro %1 " with "X" gives "Erro X".
		/// A null or empty sMsg gives "".
		/// </summary>
		public static string SetMensagem(string sMsg, string sArg)
		{
			if (string.IsNullOrEmpty(sMsg))
				sMsg = "";
			return sMsg.Replace("%1", sArg).TrimEnd(new char[] {});
		}

		/// <summary>
		/// The CDATA node belongs to a new, throwaway XmlDocument, so adding it to another document
		/// needs ImportNode first.
		/// </summary>
		public static XmlCDataSection StringToCData(string sDados)
		{
			XmlDocument docXML = new XmlDocument();
			return docXML.CreateCDataSection(sDados);
		}

		/// <summary>
		/// Returns true when sCodUsuario is a system user of the current store for the module
		/// Auxiliar.ATENDIMENTO.ID_MODULO. It chooses between cloud and local exactly as
		/// ContatoPadrao does, and an empty user code throws before querying.
		/// </summary>
		public static bool Vendedor(string sCodUsuario)
		{
			GenericCommand oComando;
			GenericSql oAdo;
			System.Data.DataTable dtDados = null;
			System.Exception oErro = null;
			Boolean blnTemContato = false;
			try
			{
				if (sCodUsuario == string.Empty)
					throw new Exception("Usuário não Informado !");
				oComando = new GenericCommand();
				if ((_oComandoNuvem.Connection as SqlConnection).State == ConnectionState.Open)
				{
					oComando = _oComandoNuvem;
					oAdo = _oAdoNuvem;
				}
				else
				{
					oComando = _oComandoLocal;
					oAdo = _oAdoLocal;
				}

				oComando.Parameters.Clear();
				oComando.CommandText = ClassComando.SelectVerificaUsuario();
				oComando.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja);
				oComando.Parameters.AddWithValue("@CODUSUARIOSISTEMA", sCodUsuario);
				oComando.Parameters.AddWithValue("@IDMODULO", Auxiliar.ATENDIMENTO.ID_MODULO);
				if (oAdo.GenericReadSql(ref dtDados, oComando, "TB_USUARIO_SISTEMA", ref oErro, true))
				{
					if (dtDados != null && dtDados.Rows.Count > 0)
					{
						blnTemContato = true;
					}
				}
			}
			catch (Exception ex)
			{
				blnTemContato = false;
				throw new Exception("Erro Vendedor: \n" + ex.Message);
			}
			return blnTemContato;
		}
		#endregion
	}
}
