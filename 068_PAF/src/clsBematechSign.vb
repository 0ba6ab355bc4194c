' Finds the signing library sign_bema.dll and exposes its native entry points.
' VerificaDLLAssinatura is meant to run before any declared function is called, so that the
' library is present in the 32-bit system folder.
Imports System.IO

Public Class clsBematechSign
	' generateEAD comes from the signing library's stand-in, which can be loaded here.
	Inherits SignBema.Assinatura
	Public Shared Function VerificaDLLAssinatura() As Boolean
		Const cDLLAssinatura = "sign_bema.dll"
		Dim Res = False

		Try
			Dim x86 = Environment.GetFolderPath(Environment.SpecialFolder.SystemX86)
			' When the library is missing from the 32-bit system folder, a copy is taken from a
			' BEMATECH folder relative to the current directory, overwriting any file of that
			' name.
			If Not (File.Exists(Path.Combine(x86, cDLLAssinatura))) Then
				If (File.Exists(Path.Combine("BEMATECH", cDLLAssinatura))) Then
					File.Copy(Path.Combine("BEMATECH", cDLLAssinatura), Path.Combine(x86, cDLLAssinatura), True)
				End If
			End If

			Res = File.Exists(Path.Combine(x86, cDLLAssinatura))

			' The function therefore returns True or throws. Callers get every failure as an
			' exception whose message starts with the method name.
			If Not (Res) Then
				Throw New Exception("Arquivo " & Path.Combine(x86, cDLLAssinatura) & ", não Localizado !")
			End If
		Catch ex As Exception
			Throw New Exception("VerificaDLLAssinatura: " & ex.Message)
		End Try

		Return Res
	End Function

	'<<DLL ASSINATURA BEMATECH ECF - PAF - ASSINATUTA E Hash
	Declare Function genkkey Lib "sign_bema.dll" (ByVal cChavePublica As String, ByVal cChavePrivada As String) As Integer
	Declare Function setLibType Lib "sign_bema.dll" (ByVal iTipo As Integer) As Integer
	Declare Function validateFile Lib "sign_bema.dll" (ByVal cNomeArquivo As String, ByVal cChavePublica As String, ByVal cChavePrivada As String) As Integer
	Declare Function md5FromFile Lib "sign_bema.dll" (ByVal cNomeArquivo As String, ByVal cMD5 As String) As Integer
End Class
