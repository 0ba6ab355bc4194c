' JSON reply shape of the remote API: a single message field, read by ClassSolleNixAPI.PostDados.
Imports Auxiliares
Imports Auxiliares.JSONWelsarel

Public Class ClassRespostaSolleNix
	<JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
	Public Class RetornoAPI
		Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer

		Public Property message As String
	End Class
End Class
