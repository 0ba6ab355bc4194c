' Builds T-SQL seed scripts as plain strings, one shared function per lookup table, and returns
' that text to the caller. None of the functions opens a connection or runs SQL; each one only
' concatenates literal blocks. Most blocks check for a row by its code and insert it only when the
' row is absent, so running a script again leaves existing rows alone. The document-type script
' instead rewrites existing descriptions, and the address-type script seeds only an empty table.
' The functions share no state and can be called in any order, and four of them return an empty
' string if an exception is caught.
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.Linq
Imports System.IO.Compression
Imports System.ServiceProcess
Imports System.Data.Odbc
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

Partial Public Class Script

    ''' <summary>
    ''' Returns an upsert script for TB_TIPO_DOCUMENTO covering eleven codes: 1 to 6, 13, 15, 19, 20
    ''' and 50. The function name doubles as the result variable, so each += appends one block to
    ''' the text built so far.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Documento() As String

        Try

            ' Each block inserts the code when it is missing and otherwise overwrites
            ' DSC_TIPO_DOCUMENTO and stamps DTA_ULT_ALTERACAO. For example, an existing row '2'
            ' with a different description becomes 'Carteira Identidade' with the current
            ' GETDATE() on every run. A description edited directly in the database is therefore
            ' reverted by the next run.
            Alimenta_Tipo_Documento = " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '1')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
  	DTA_ULT_ALTERACAO) 
   VALUES( 
   '1', 
   'Reg. Profissional',
	 GETDATE()) 
 End
  ELSE
  BEGIN
    UPDATE TB_TIPO_DOCUMENTO 
	 SET DSC_TIPO_DOCUMENTO ='Reg. Profissional',
         DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='1'
   End 
"

            ' Every literal ends with a line break after its closing End, so the next IF always
            ' begins on a new statement. An added block must keep that trailing break or start
            ' with whitespace.
            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '2')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '2', 
   'Carteira Identidade',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Carteira Identidade',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='2'
   End 
"

            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '3')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '3', 
   'Cad. Pessoa Física',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Cad. Pessoa Física',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='3'
   End 
"

            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '4')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '4', 
   'Autorização Trabalho',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Autorização Trabalho',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='4'
   End 
"

            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '5')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '5', 
   'Certidão Nascimento',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Certidão Nascimento',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='5'
   End 
"

            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '6')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '6', 
   'Certidão Casamento',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Certidão Casamento',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='6'
   End 
"

            ' Codes are compared as text literals, so '13' matches only a stored value of exactly
            ' '13'. It is not treated as a number.
            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '13')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '13', 
   'Passaporte',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Passaporte',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='13'
   End 
"

            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '15')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '15', 
   'Carteira Habilitação',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Carteira Habilitação',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='15'
   End 
"

            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '19')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '19', 
   'Inscrição Estadual',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Inscrição Estadual',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='19'
   End 
"

            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '20')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '20', 
   'Inscrição Municipal',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='Inscrição Municipal',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='20'
   End 
"

            ' This is the last block, and the finished script holds all eleven IF/ELSE pairs with
            ' no wrapping transaction. Each pair therefore succeeds or fails on its own when the
            ' script is executed.
            Alimenta_Tipo_Documento += " IF NOT EXISTS(SELECT DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO WHERE COD_TIPO_DOCUMENTO = '50')
  BEGIN
   INSERT INTO TB_TIPO_DOCUMENTO( 
   COD_TIPO_DOCUMENTO, 
   DSC_TIPO_DOCUMENTO,
   DTA_ULT_ALTERACAO) 
  VALUES( 
   '50', 
   'C.T.P.S.',
	  GETDATE()) 
 End
 ELSE
 BEGIN
   UPDATE TB_TIPO_DOCUMENTO 
	  SET DSC_TIPO_DOCUMENTO ='C.T.P.S.',
        DTA_ULT_ALTERACAO = GETDATE()
    WHERE
	      COD_TIPO_DOCUMENTO ='50'
   End 
"

        Catch ex As Exception
            ' The caller receives an empty string rather than a partial script, so it should check
            ' for empty text before executing.
            Alimenta_Tipo_Documento = String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Returns a script that seeds TB_TIPO_ENDERECO with codes 1 to 3 in a single guarded group.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Endereco() As String

        Try
            ' The guard counts every row in the table rather than looking up single codes. If the
            ' table holds only row '1', COUNT(*) is 1, and rows '2' and '3' are never added by
            ' this script.
            Alimenta_Tipo_Endereco = " IF ((SELECT COUNT(*) FROM TB_TIPO_ENDERECO)=0) 
 BEGIN 
		INSERT INTO TB_TIPO_ENDERECO( 
		COD_TIPO_ENDERECO,  
		DSC_TIPO_ENDERECO)
		VALUES( 
		'1',  
		'ENTREGA') 
 
		INSERT INTO TB_TIPO_ENDERECO( 
		COD_TIPO_ENDERECO,  
		DSC_TIPO_ENDERECO)
		VALUES( 
		'2',  
		'FATURAMENTO') 
 
		INSERT INTO TB_TIPO_ENDERECO( 
		COD_TIPO_ENDERECO,  
		DSC_TIPO_ENDERECO)
		VALUES( 
		'3',  
		'COBRANÇA') 
 
 END 
"

        Catch ex As Exception
            ' As in the document script, a caught exception yields an empty string instead of SQL.
            Alimenta_Tipo_Endereco = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns a script for TB_TIPO_FABRICANTE covering codes A, C, F, O, R and T. Each code is
    ''' inserted only when absent, and existing descriptions and dates are never updated.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Fabricante() As String

        Try
            ' The single-letter code is both the existence test and the inserted key. Renaming a
            ' description here therefore has no effect on databases that already hold the code.
            Alimenta_Tipo_Fabricante = "IF NOT EXISTS (SELECT COD_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'A') 
 BEGIN 
		INSERT INTO TB_TIPO_FABRICANTE( 
		COD_TIPO_FABRICANTE,  
		DSC_TIPO_FABRICANTE,  
		DTA_ULT_ALTERACAO)
		VALUES( 
		'A',  
		'FABRICANTE',  
		GETDATE()) 
END 
"

            Alimenta_Tipo_Fabricante += " IF NOT EXISTS (SELECT COD_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'C') 
 BEGIN 
		INSERT INTO TB_TIPO_FABRICANTE( 
		COD_TIPO_FABRICANTE,  
		DSC_TIPO_FABRICANTE,  
		DTA_ULT_ALTERACAO)
		VALUES( 
		'C',  
		'CONTADOR',  
		GETDATE()) 
 END 
"

            ' This literal has no leading space, so it relies on the previous block ending with a
            ' line break to separate END from IF.
            Alimenta_Tipo_Fabricante += "IF NOT EXISTS (SELECT COD_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'F') 
 BEGIN 
		INSERT INTO TB_TIPO_FABRICANTE( 
		COD_TIPO_FABRICANTE,  
		DSC_TIPO_FABRICANTE,  
		DTA_ULT_ALTERACAO)
		VALUES( 
		'F',  
		'FORNECEDOR',  
		GETDATE()) 
 END 
"


            Alimenta_Tipo_Fabricante += " IF NOT EXISTS (SELECT COD_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'O') 
 BEGIN 
		INSERT INTO TB_TIPO_FABRICANTE( 
		COD_TIPO_FABRICANTE,  
		DSC_TIPO_FABRICANTE,  
		DTA_ULT_ALTERACAO)
		VALUES( 
		'O',  
		'OUTROS',  
		GETDATE()) 
 END 
"

            Alimenta_Tipo_Fabricante += " IF NOT EXISTS (SELECT COD_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'R') 
 BEGIN 
		INSERT INTO TB_TIPO_FABRICANTE( 
		COD_TIPO_FABRICANTE,  
		DSC_TIPO_FABRICANTE,  
		DTA_ULT_ALTERACAO)
		VALUES( 
		'R',  
		'REVENDA',  
		GETDATE()) 
 END 
"

            Alimenta_Tipo_Fabricante += " IF NOT EXISTS (SELECT COD_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'T') 
 BEGIN 
		INSERT INTO TB_TIPO_FABRICANTE( 
		COD_TIPO_FABRICANTE,  
		DSC_TIPO_FABRICANTE,  
		DTA_ULT_ALTERACAO)
		VALUES( 
		'T',  
		'TRANSPORTADORA',  
		GETDATE()) 
 END 
"
        Catch ex As Exception
            ' On any caught exception, the caller gets an empty script.
            Alimenta_Tipo_Fabricante = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns insert-if-missing blocks for the two TB_TIPO_FIDELIDADE codes, C and E. Unlike the
    ''' functions around it, there is no Try, so any exception propagates to the caller.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Fidelidade() As String

        Alimenta_Tipo_Fidelidade = " IF NOT EXISTS(SELECT COD_TIPO_FIDELIDADE FROM TB_TIPO_FIDELIDADE WHERE COD_TIPO_FIDELIDADE = 'C')
 BEGIN
		INSERT INTO TB_TIPO_FIDELIDADE(
					COD_TIPO_FIDELIDADE,
					DSC_TIPO_FIDELIDADE,
					DTA_ULT_ALTERACAO)
					VALUES(
					'C',
					'CosmoPro',
					GETDATE())
 END
"
        ' Appends to the first block. If this were changed to plain assignment, code 'C' would
        ' drop out of the script.
        Alimenta_Tipo_Fidelidade += " IF NOT EXISTS(SELECT COD_TIPO_FIDELIDADE FROM TB_TIPO_FIDELIDADE WHERE COD_TIPO_FIDELIDADE = 'E')
 BEGIN
		INSERT INTO TB_TIPO_FIDELIDADE(
					COD_TIPO_FIDELIDADE,
					DSC_TIPO_FIDELIDADE,
					DTA_ULT_ALTERACAO)
					VALUES(
					'E',
					'ElloMais',
					GETDATE())
 END
"
        ' An explicit Return is used here, whereas the Try-based functions rely on the implicit
        ' function-name variable.
        Return Alimenta_Tipo_Fidelidade
    End Function

    ''' <summary>
    ''' Returns insert-if-missing blocks for TB_TIPO_FRETE codes 0 to 4 and 9, with no Try around
    ''' them.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Frete() As String

        ' Only missing codes are inserted. Changing a description here does not alter rows already
        ' present in a database.
        Alimenta_Tipo_Frete = " IF NOT EXISTS(SELECT COD_TIPO_FRETE FROM TB_TIPO_FRETE WHERE COD_TIPO_FRETE = '0')
 BEGIN
	INSERT INTO TB_TIPO_FRETE(
				COD_TIPO_FRETE,
				DSC_TIPO_FRETE,
				DTA_ULT_ALTERACAO)
				VALUES(
				'0',
				'POR CONTA DO EMITENTE',
				GETDATE())
 END
"
        Alimenta_Tipo_Frete += " IF NOT EXISTS(SELECT COD_TIPO_FRETE FROM TB_TIPO_FRETE WHERE COD_TIPO_FRETE = '1')
 BEGIN
	INSERT INTO TB_TIPO_FRETE(
				COD_TIPO_FRETE,
				DSC_TIPO_FRETE,
				DTA_ULT_ALTERACAO)
				VALUES(
				'1',
				'POR CONTA DO DESTINATARIO',
				GETDATE())
 END
"
        Alimenta_Tipo_Frete += " IF NOT EXISTS(SELECT COD_TIPO_FRETE FROM TB_TIPO_FRETE WHERE COD_TIPO_FRETE = '2')
 BEGIN
	INSERT INTO TB_TIPO_FRETE(
				COD_TIPO_FRETE,
				DSC_TIPO_FRETE,
				DTA_ULT_ALTERACAO)
				VALUES(
				'2',
				'POR CONTA DE TERCEIROS',
				GETDATE())
 END
"
        ' As with codes 3 and 4, the literal starts directly with IF and depends on the preceding
        ' block's trailing line break.
        Alimenta_Tipo_Frete += "IF NOT EXISTS(SELECT COD_TIPO_FRETE FROM TB_TIPO_FRETE WHERE COD_TIPO_FRETE = '3')
 BEGIN
	INSERT INTO TB_TIPO_FRETE(
				COD_TIPO_FRETE,
				DSC_TIPO_FRETE,
				DTA_ULT_ALTERACAO)
				VALUES(
				'3',
				'POR CONTA DO REMETENTE',
				GETDATE())
 END
"
        Alimenta_Tipo_Frete += "IF NOT EXISTS(SELECT COD_TIPO_FRETE FROM TB_TIPO_FRETE WHERE COD_TIPO_FRETE = '4')
 BEGIN
	INSERT INTO TB_TIPO_FRETE(
				COD_TIPO_FRETE,
				DSC_TIPO_FRETE,
				DTA_ULT_ALTERACAO)
				VALUES(
				'4',
				'POR CONTA DO DESTINATARIO',
				GETDATE())
 END
"
        ' Code 9 follows 4 with no codes in between, so the table gets exactly six rows from this
        ' script.
        Alimenta_Tipo_Frete += " IF NOT EXISTS(SELECT COD_TIPO_FRETE FROM TB_TIPO_FRETE WHERE COD_TIPO_FRETE = '9')
 BEGIN
	INSERT INTO TB_TIPO_FRETE(
				COD_TIPO_FRETE,
				DSC_TIPO_FRETE,
				DTA_ULT_ALTERACAO)
				VALUES(
				'9',
				'SEM FRETE',
				GETDATE())
 END
"

        ' Returns the complete concatenation of all six blocks.
        Return Alimenta_Tipo_Frete
    End Function

    ''' <summary>
    ''' Returns insert-if-missing blocks for TB_TIPO_OBS codes 1 and 2. This table has no
    ''' DTA_ULT_ALTERACAO column in the insert.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Obs() As String

        Try
            ' The description column here is DESC_TIPO_OBS, not the DSC_ prefix used by the other
            ' tables. Any new block for this table must use that name.
            Alimenta_Tipo_Obs = " IF NOT EXISTS (select cod_tipo_obs from TB_TIPO_OBS where COD_TIPO_OBS = '1') 
 BEGIN 
		INSERT INTO TB_TIPO_OBS( 
		COD_TIPO_OBS, 
		DESC_TIPO_OBS) 
		VALUES( 
		'1', 
		'Observação') 
 END 
"
            ' Appends code 2, and code 1 from the block above stays in the returned text.
            Alimenta_Tipo_Obs += " IF NOT EXISTS (select cod_tipo_obs from TB_TIPO_OBS where COD_TIPO_OBS = '2') 
 BEGIN 
		INSERT INTO TB_TIPO_OBS( 
		COD_TIPO_OBS, 
		DESC_TIPO_OBS) 
		VALUES( 
		'2', 
		'Referência') 
 END 
"

        Catch ex As Exception
            ' An exception leaves the caller with an empty string rather than a partial script.
            Alimenta_Tipo_Obs = String.Empty
        End Try
    End Function


End Class
