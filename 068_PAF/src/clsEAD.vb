' Signs files and hashes them. AssinaturaEAD checks that the key file and the target file exist
' and that the signing library is in place, then passes the key pair and the file to generateEAD.
' FileMD5 returns a file's MD5 as hexadecimal text. RetornarChaves reads the same key pair from
' sFileChave for other callers.
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Windows.Forms
Imports System.IO.File
Imports System.Runtime.InteropServices
Imports System
Imports Auxiliares.Publicas
Public Class clsEAD
	' Built with the system's separator: a relative path with "\" is not found on every system.
	Public Shared sFileChave As String = "PAF" & Path.DirectorySeparatorChar & "GKKUIPER.DLL"
	Public Shared Function AssinaturaEAD(ByVal sFile As String, Optional bGrava As Boolean = True, Optional ByRef sEad As String = "") As Boolean
		' The library fills these 256-space buffers in place. If it writes nothing, sRegTemp stays
		' all whitespace and the result is False.
		Dim sChvPrivada As String = " ".PadLeft(256)
		Dim sChvPublica As String = " ".PadLeft(256)
		Dim sRegTemp As String = " ".PadLeft(256)
		Dim Res = False

		Try
			If System.IO.File.Exists(sFileChave) Then
				If System.IO.File.Exists(sFile) Then
					If clsBematechSign.VerificaDLLAssinatura Then
						objINI.VarInis("GK", "v", sChvPrivada, sFileChave, "R")
						objINI.VarInis("GK", "p", sChvPublica, sFileChave, "R")

						clsBematechSign.generateEAD(sFile, sChvPublica, sChvPrivada, sRegTemp, If(bGrava, 1, 0))

						sEad = sRegTemp

						Res = Not (String.IsNullOrWhiteSpace(sRegTemp))
					End If
				Else
					Throw New Exception("Arquivo Para Assinar Não Localizado: " & sFile & " !")
				End If
			Else
				Throw New Exception("Arquivo de Chave Não Localizado !")
			End If
		Catch ex As Exception
			' Every error, including the missing-file errors thrown above, reaches the caller with
			' this method's name as a prefix.
			Throw New Exception("clsEAD.AssinaturaEAD: " & ex.Message)
		End Try
		Return Res
	End Function

	Public Shared Function FileMD5(ByVal sFile As String) As String
		Dim MD5_obj As New MD5CryptoServiceProvider
		Dim strConversao As New System.Text.StringBuilder
		Dim SourceFile As FileStream = Nothing
		Try
			SourceFile = New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
			MD5_obj.ComputeHash(SourceFile)
			SourceFile.Close()
			' Each hash byte becomes two uppercase hex digits, so the 16-byte MD5 gives 32
			' characters; a byte of 10 yields "0A".
			For c As Integer = 0 To MD5_obj.Hash.Length - 1
				strConversao.Append(System.Convert.ToString(MD5_obj.Hash(c).ToString("X2")))
			Next
			FileMD5 = strConversao.ToString()
		Catch ex As Exception
			' Any failure, such as a missing or locked file, returns an empty string instead of
			' throwing.
			FileMD5 = ""
			Exit Function
		Finally
			If SourceFile IsNot Nothing Then
				SourceFile.Close()
			End If
		End Try
	End Function


	Public Shared Function RetornarChaves(ByRef sChvPrivada As String, ByRef sChvPublica As String) As Boolean
		Dim sTemp1 As String = " ".PadLeft(256)
		Dim sTemp2 As String = " ".PadLeft(256)
		Dim Res = False

		Try
			If System.IO.File.Exists(sFileChave) Then

				objINI.VarInis("GK", "v", sTemp1, sFileChave, "R")
				objINI.VarInis("GK", "p", sTemp2, sFileChave, "R")

				Res = (Not (String.IsNullOrEmpty(sTemp1))) AndAlso (Not (String.IsNullOrEmpty(sTemp2)))

				' The outputs are assigned only when both values are non-empty. Otherwise, and on
				' any exception, the caller's strings are left unchanged and False is returned.
				If (Res) Then
					sChvPrivada = sTemp1
					sChvPublica = sTemp2
				End If
			End If
		Catch ex As Exception

		End Try

		Return Res
	End Function
End Class
