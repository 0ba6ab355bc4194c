public static class MyExtensions
{
	/// <summary>
	/// A boxed nullable such as decimal? arrives here either as null or as its underlying type.
	/// Types not listed, such as float, byte or Guid, leave the text unchanged.
	/// </summary>
	public static string Parametro(this string sTexto, string sParam, object oConteudo, bool bSemAspas = false) {
		if ( oConteudo == null ) {
			sTexto = SubstituirParametro(sTexto, "@" + sParam, "NULL");
		} else if ( oConteudo.GetType() == typeof(string) || oConteudo.GetType() == typeof(char) ) {
			if ( bSemAspas )
				sTexto = SubstituirParametro(sTexto, "@" + sParam, oConteudo.ToString(), true);
			else
				sTexto = SubstituirParametro(sTexto, "@" + sParam, Auxiliares.Publicas.objSTR.QuotedStr(oConteudo.ToString(), true));
		} else if ( oConteudo.GetType() == typeof(System.DateTime) ) {
			Auxiliares.Data objDat = new Auxiliares.Data();
			sTexto = SubstituirParametro(sTexto, "@" + sParam, Auxiliares.Publicas.objSTR.QuotedStr(objDat.DToST((System.DateTime)oConteudo, false), true));
			objDat = null;
		} else if ( oConteudo.GetType() == typeof(bool) ) {
			sTexto = SubstituirParametro(sTexto, "@" + sParam, (bool)oConteudo ? "true" : "false");
		} else if ( oConteudo.GetType() == typeof(short) || oConteudo.GetType() == typeof(int) || oConteudo.GetType() == typeof(long) ) {
			sTexto = SubstituirParametro(sTexto, "@" + sParam, oConteudo.ToString());
		} else if ( oConteudo.GetType() == typeof(decimal) || oConteudo.GetType() == typeof(double) ) {
			// ToString follows the current culture, so 12,5 under a comma culture is written as
			// 12.5.
			sTexto = SubstituirParametro(sTexto, "@" + sParam, oConteudo.ToString().Replace(",", "."));
		}
		return sTexto;
	}

	// bNosLiterais: the marker stands inside a quoted text too, as the value unquoted (bSemAspas) is meant to be, e.g. '%@nomecontato%'.
	private static string SubstituirParametro(string sTexto, string sMarcador, string sValor, bool bNosLiterais = false) {
		System.Text.StringBuilder sb = new System.Text.StringBuilder(sTexto.Length);
		bool bEmLiteral = false;
		int i = 0;
		while ( i < sTexto.Length ) {
			char c = sTexto[i];
			if ( c == '\'' ) {
				bEmLiteral = !bEmLiteral;
			} else if ( ( !bEmLiteral || bNosLiterais ) && string.CompareOrdinal(sTexto, i, sMarcador, 0, sMarcador.Length) == 0 ) {
				int iFim = i + sMarcador.Length;
				// Boundary check: @CODORGAO does not replace the start of @CODORGAOUF, because the
				// next character, U, is a letter.
				if ( iFim >= sTexto.Length || !( char.IsLetterOrDigit(sTexto[iFim]) || sTexto[iFim] == '_' ) ) {
					sb.Append(sValor);
					i = iFim;
					continue;
				}
			}
			sb.Append(c);
			i++;
		}
		return sb.ToString();
	}
}

public class DadosBanco
{
	public string sIp { get; set; }
	public string sBanco { get; set; }
	public string sUsuario { get; set; }
	public string sSenha { get; set; }
	public string sPorta { get; set; }
	public string sContrato { get; set; }
	public string sSchema { get; set; }
}
