' Builds T-SQL upsert text for cash movement rows in TB_CAIXA and invoice rows in TB_NFE, without
' executing anything. Each batch checks for an existing row by its key columns, then inserts a new
' row or updates the existing one. InsertMovCaixa writes the values straight into the text, while
' InserirNfe returns text with named parameters that the caller must bind.
Imports System.Data.SqlClient


Partial Public Class ClassCommand

    ''' <summary>
    ''' Returns the batch for one movement, or an empty string if building it throws, so callers
    ''' should check for empty before running it.
    ''' </summary>
    Public Shared Function InsertMovCaixa(ByVal strMov As ClassEstrutura.TB_VDA_MOVCAIXA) As String


        Try

            ' Replaces Nothing with empty strings on the passed structure before the text is
            ' built, so null fields are stored as '' rather than NULL.
            If strMov.sCOD_CAIXA Is Nothing Then
                strMov.sCOD_CAIXA = String.Empty
            End If
            If strMov.sCOD_CLIENTE Is Nothing Then
                strMov.sCOD_CLIENTE = String.Empty
            End If

            If strMov.sCOD_LOJA Is Nothing Then
                strMov.sCOD_LOJA = String.Empty
            End If

            If strMov.sDSC_MOVCAIXA Is Nothing Then
                strMov.sDSC_MOVCAIXA = String.Empty
            End If
            If strMov.sDTA_HRA_MOVCAIXA Is Nothing Then
                strMov.sDTA_HRA_MOVCAIXA = String.Empty
            End If

            If strMov.sDTA_HRA_VENDA Is Nothing Then
                strMov.sDTA_HRA_VENDA = String.Empty
            End If
            If strMov.sNRO_MOVCAIXA Is Nothing Then
                strMov.sNRO_MOVCAIXA = String.Empty
            End If
            If strMov.sCOD_RELACIONADO Is Nothing Then
                strMov.sCOD_RELACIONADO = String.Empty
            End If
            If strMov.sFLG_RELACIONADO Is Nothing Then
                strMov.sFLG_RELACIONADO = String.Empty
            End If

            ' Turns Nothing into an empty string and doubles each single quote so a value stays
            ' inside its quoted literal; for example O'Neil becomes O''Neil.
            Dim sqlTexto As Func(Of String, String) = Function(valor) If(valor, String.Empty).Replace("'", "''")

            ' The key is COD_LOJA, DTA_HRA_MOVCAIXA, TIPO_MOVCAIXA and COD_MEIO_PAGAMENTO, so two
            ' calls with the same four values produce one row. The decimal is written unquoted,
            ' with any comma changed to a point; for example 12,5 under a comma-decimal culture
            ' becomes 12.5.
            Dim sSQL As String = " IF NOT EXISTS(SELECT NRO_MOVCAIXA FROM TB_CAIXA (NOLOCK) 
								  WHERE 
								  COD_LOJA = '" & sqlTexto(strMov.sCOD_LOJA) & "' AND  
								  DTA_HRA_MOVCAIXA = '" & sqlTexto(strMov.sDTA_HRA_MOVCAIXA) & "' AND 
								  TIPO_MOVCAIXA = '" & sqlTexto(strMov.sTIPO_MOVCAIXA) & "' AND 
                          COD_MEIO_PAGAMENTO = '" & sqlTexto(strMov.sCOD_MEIO_PAGAMENTO) & "') 
 BEGIN 
		INSERT INTO TB_CAIXA( 
					COD_LOJA, 
					DTA_HRA_VENDA, 
					DTA_HRA_MOVCAIXA, 
					NRO_MOVCAIXA, 
					COD_CAIXA, 
					COD_CLIENTE, 
					DSC_MOVCAIXA, 
					TIPO_MOVCAIXA, 
					VLR_MOVCAIXA, 
					COD_RELACIONADO, 
					FLG_RELACIONADO, 
               COD_MEIO_PAGAMENTO, 
               DTA_ULT_ALTERACAO) 
					VALUES( 
					'" & sqlTexto(strMov.sCOD_LOJA) & "', 
					'" & sqlTexto(strMov.sDTA_HRA_VENDA) & "', 
					'" & sqlTexto(strMov.sDTA_HRA_MOVCAIXA) & "', 
					'" & sqlTexto(strMov.sNRO_MOVCAIXA) & "', 
					'" & sqlTexto(strMov.sCOD_CAIXA) & "', 
					'" & sqlTexto(strMov.sCOD_CLIENTE) & "', 
					'" & sqlTexto(strMov.sDSC_MOVCAIXA) & "', 
					'" & sqlTexto(strMov.sTIPO_MOVCAIXA) & "', 
					" & strMov.dVLR_MOVCAIXA.ToString().Replace(",", ".") & ", 
					'" & sqlTexto(strMov.sCOD_RELACIONADO) & "', 
					'" & sqlTexto(strMov.sFLG_RELACIONADO) & "', 
               '" & sqlTexto(strMov.sCOD_MEIO_PAGAMENTO) & "', 
               GETDATE()) 
 END 
 ELSE
 BEGIN
      UPDATE TB_CAIXA SET 
         DTA_HRA_VENDA= '" & sqlTexto(strMov.sDTA_HRA_VENDA) & "',
         NRO_MOVCAIXA= '" & sqlTexto(strMov.sNRO_MOVCAIXA) & "',
         COD_CAIXA= '" & sqlTexto(strMov.sCOD_CAIXA) & "',
         COD_CLIENTE= '" & sqlTexto(strMov.sCOD_CLIENTE) & "',
         DSC_MOVCAIXA= '" & sqlTexto(strMov.sDSC_MOVCAIXA) & "',
         VLR_MOVCAIXA= " & strMov.dVLR_MOVCAIXA.ToString().Replace(",", ".") & ", 
         COD_RELACIONADO= '" & sqlTexto(strMov.sCOD_RELACIONADO) & "',
         FLG_RELACIONADO= '" & sqlTexto(strMov.sFLG_RELACIONADO) & "',
         DTA_ULT_ALTERACAO= GETDATE()
         WHERE 
			COD_LOJA = '" & sqlTexto(strMov.sCOD_LOJA) & "' AND  
			DTA_HRA_MOVCAIXA = '" & sqlTexto(strMov.sDTA_HRA_MOVCAIXA) & "' AND 
			TIPO_MOVCAIXA = '" & sqlTexto(strMov.sTIPO_MOVCAIXA) & "' AND 
         COD_MEIO_PAGAMENTO= '" & sqlTexto(strMov.sCOD_MEIO_PAGAMENTO) & "'
 END
"
            ' The UPDATE branch leaves the four key columns unchanged and rewrites every other
            ' column, setting DTA_ULT_ALTERACAO to the server time.
            Return sSQL

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function InserirNfe() As String


        ' A row is identified by series, store, invoice number and model, and a new row gets all
        ' six parameter values.
        Dim strSQL As String = " IF NOT EXISTS(SELECT NRO_SERIE FROM TB_NFE (NOLOCK)  
				 WHERE  
 				 NRO_SERIE = @NROSERIE AND  
 				 COD_LOJA = @CODLOJA AND  
 				 NRO_NFE = @NRONFE AND  
 				 NRO_MODELO = @NROMODELO) 
 BEGIN 
 		INSERT INTO TB_NFE( 
 					NRO_NFE, 
 					COD_LOJA, 
 					STS_NFE, 
 					NRO_SERIE, 
 					NRO_MODELO, 
 					COD_USUARIO_SISTEMA, 
 					DTA_ULT_ALTERACAO) 
 					VALUES( 
 					@NRONFE, 
 					@CODLOJA, 
 					@STSNFE, 
 					@NROSERIE, 
 					@NROMODELO, 
 					@CODUSUARIOSISTEMA, 
 					GETDATE()) 
  
 END 
"
        ' When the row already exists, only STS_NFE, COD_USUARIO_SISTEMA and the change timestamp
        ' are updated.
        strSQL += " ELSE " & vbNewLine &
                  " BEGIN " & vbNewLine &
                  " 		UPDATE TB_NFE SET  " & vbNewLine &
                  " 				STS_NFE = @STSNFE, " & vbNewLine &
                  " 				COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA, " & vbNewLine &
                  " 				DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                  " 				WHERE  " & vbNewLine &
                  " 				NRO_SERIE = @NROSERIE AND  " & vbNewLine &
                  " 				COD_LOJA = @CODLOJA AND  " & vbNewLine &
                  " 				NRO_NFE = @NRONFE AND  " & vbNewLine &
                  " 				NRO_MODELO = @NROMODELO " & vbNewLine &
                  " END " & vbNewLine



        Return strSQL
    End Function

End Class
