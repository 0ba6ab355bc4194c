' Builds, but does not run, one T-SQL batch that seeds the list of fields for each label layout.
' For every label code it appends a block that, when the code is present in TB_ETIQUETAS, inserts
' each numbered field row into TB_ETIQUETA_CAMPOS unless a row with that label code and IDE_SEQFIS
' already exists. The blocks are concatenated into a single string in a fixed order and returned,
' and the caller must execute it against the database. An exception while building yields an empty
' string. Because every insert is guarded by an existence check, running the batch again adds only
' the rows that are still missing.
Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.IO.Compression
Imports System.Net.Mail
Imports System.Xml.Serialization
Imports Correios
Partial Public Class Script
    ''' <summary>
    ''' Shared and takes no parameters, so each call rebuilds identical text from literals. Nothing
    ''' here opens a connection or touches the database; the only output is the returned command
    ''' text. In that text the per-label blocks follow one another, each ending in vbCrLf, so SQL
    ''' Server reads them as consecutive statements. Several blocks start with IF directly after the
    ''' previous block's END with no leading space. Any code that splits, trims or rejoins the
    ''' result must keep those line breaks, or tokens from neighbouring blocks would run together.
    ''' </summary>
    Public Shared Function Alimenta_Etiqueta_Campos() As String
        ' The Try covers only the string building. Any exception raised while concatenating is
        ' turned into an empty return value instead of propagating, so an empty string is the only
        ' failure signal a caller receives from this function.
        Try
            ' Accumulates the whole batch. Each later block is appended with +=, which produces a
            ' new string every time, so the final text holds the blocks in exactly the order they
            ' are appended below. Reordering the appends changes only statement order, because
            ' every block is independent of the others.
            Dim sCmd As String

            ' Block for label '001'. The outer IF EXISTS tests TB_ETIQUETAS for the label row. The
            ' BEGIN and END around the inner checks are required, because a T-SQL IF governs only
            ' the single next statement; without them only the first field check would depend on
            ' the label row. Inside, four guarded inserts add fields 1 to 4: product code, product
            ' description at positions 2 and 3, and sale value. Example: the label row exists and
            ' rows 1 and 3 are already stored, so only seq 2 and 4 are inserted, each stamped with
            ' the server time from GETDATE().
            sCmd = " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '001') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '001' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '001', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '001' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '001', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '001' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '001', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '001' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '001', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'VALOR DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '002' follows the same guarded pattern with four fields, but in a different
            ' order from '001': description at positions 1 and 2, product code at 3, sale value at
            ' 4. IDE_SEQFIS is therefore the field's place within one label only, not a shared
            ' field identifier. The NOT EXISTS tests match on label and sequence alone. If a
            ' database already holds '002' seq 3 with other text, that text stays, so editing a
            ' DSC_LINHA literal here affects only rows that are not yet present.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '002') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '002' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '002', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '002' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '002', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '002' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '002', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '002' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '002', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'VALOR DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '003' has three fields: product code, description and sale value. Blocks hold
            ' different numbers of fields, and IDE_SEQFIS simply runs from 1 up to that count. If
            ' the label row for '003' is absent when the batch runs, the whole block is skipped,
            ' including its three inner checks. The rows appear only on a later run of the batch
            ' made after the label has been added to TB_ETIQUETAS.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '003') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '003' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '003', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '003' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '003', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '003' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '003', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'VALOR DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '004' has seven fields, the most of any block here: store name, description,
            ' product code, bar code at positions 4 and 5, product code again at 6, and 'VALOR
            ' VENDA' at 7. The wording 'VALOR VENDA' differs from the 'VALOR DE VENDA' stored for
            ' several other labels. Worked case: with '004' present and no rows for it yet, seven
            ' rows are inserted. On a second run all seven NOT EXISTS tests are false and nothing
            ' is added.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '004') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '004' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '004', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'NOME DA LOJA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '004' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '004', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '004' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '004', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '004' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '004', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'CÓDIGO DE BARRA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '004' AND IDE_SEQFIS =5 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '004', " & vbCrLf &
                    " 							    5, " & vbCrLf &
                    " 							    'CÓDIGO DE BARRA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '004' AND IDE_SEQFIS =6 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '004', " & vbCrLf &
                    " 							    6, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '004' AND IDE_SEQFIS =7 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							   '004', " & vbCrLf &
                    " 							   7, " & vbCrLf &
                    " 							   'VALOR VENDA', " & vbCrLf &
                    " 							   GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '005' has three fields: description at positions 1 and 2 and product code at
            ' 3. This fragment starts with IF and no leading space. It stays a separate statement
            ' only because the previous fragment ends with vbCrLf after its closing END. The lines
            ' here are indented with tabs only, which has no effect on the SQL.
            sCmd += "IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '005') " & vbCrLf &
                    "BEGIN " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '005' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '005', " & vbCrLf &
                    "							    1, " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '005' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '005', " & vbCrLf &
                    "							    2, " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '005' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '005', " & vbCrLf &
                    "							    3, " & vbCrLf &
                    "							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "END " & vbCrLf

            ' From label '006' through label '008', each field is a standalone IF NOT EXISTS
            ' statement. None of them checks that the label exists in TB_ETIQUETAS, so these rows
            ' are inserted whenever they are missing, whether or not the label row is present. The
            ' probe selects DSC_LINHA instead of NRO_ETIQUETA. EXISTS ignores the select list, so
            ' the test behaves the same: it checks only for a row with label '006' and seq 1, here
            ' the product code.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '006' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 1)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'006'," & vbCrLf &
                    "					1," & vbCrLf &
                    "					'CÓDIGO DO PRODUTO'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Second field of label '006', the product description at seq 2. Each of these
            ' standalone statements has its own BEGIN and END and is independent of the others. A
            ' row already present at seq 1 does not stop seq 2 from being added, and a missing seq
            ' 1 does not block it either.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '006' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 2)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'006'," & vbCrLf &
                    "					2," & vbCrLf &
                    "					'DESCRIÇÃO DO PRODUTO'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Completes label '006' with three fields: 1 product code, 2 description, 3 sale
            ' value. The label code is a three-character string literal and the comparison is on
            ' text, so '006' and '6' would count as different labels. Any new standalone entry
            ' must repeat the zero-padded form.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '006' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 3)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'006'," & vbCrLf &
                    "					3," & vbCrLf &
                    "					'VALOR DE VENDA'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Label '007', seq 1, again with no check of TB_ETIQUETAS. The order differs from
            ' '006': here the description comes first and the product code second. Code that reads
            ' these rows by IDE_SEQFIS gets a different field at the same position for these two
            ' labels.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '007' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 1)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'007'," & vbCrLf &
                    "					1," & vbCrLf &
                    "					'DESCRIÇÃO DO PRODUTO'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Label '007', seq 2: product code. The guard and the insert name the same label and
            ' sequence. Changing one without the other would either skip a row that is missing or
            ' try to insert a row that already exists.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '007' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 2)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'007'," & vbCrLf &
                    "					2," & vbCrLf &
                    "					'CÓDIGO DO PRODUTO'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Label '007', seq 3: sale value. With the two statements before it, '007' gets
            ' exactly three rows on a database that had none for it. After the first run, repeated
            ' runs leave them unchanged.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '007' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 3)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'007'," & vbCrLf &
                    "					3," & vbCrLf &
                    "					'VALOR DE VENDA'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Label '008', seq 1: product description. The value line has a space before its tabs.
            ' That whitespace lies outside the quotes, so the stored text is exactly 'DESCRIÇÃO DO
            ' PRODUTO'. Only characters between the quote marks reach DSC_LINHA.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '008' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 1)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'008'," & vbCrLf &
                    "					1," & vbCrLf &
                    " 					'DESCRIÇÃO DO PRODUTO'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Label '008', seq 2: product code. This is the same standalone pattern with no check
            ' of TB_ETIQUETAS. The first line of the fragment ends without a trailing space, and
            ' the line break and the tabs that follow keep FROM TB_ETIQUETA_CAMPOS apart from
            ' WHERE.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS" & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '008' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 2)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'008'," & vbCrLf &
                    "					2," & vbCrLf &
                    "					'CÓDIGO DO PRODUTO'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Label '008', seq 3: sale value. This is the last standalone entry; the blocks after
            ' it are all guarded by TB_ETIQUETAS again. No block in this batch creates fields for
            ' labels '009' or '010', nor for '022' to '029'.
            sCmd += " IF NOT EXISTS(SELECT DSC_LINHA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "							   WHERE NRO_ETIQUETA = '008' AND " & vbCrLf &
                    "							   IDE_SEQFIS = 3)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    " " & vbCrLf &
                    "		INSERT INTO TB_ETIQUETA_CAMPOS(" & vbCrLf &
                    "					NRO_ETIQUETA," & vbCrLf &
                    "					IDE_SEQFIS," & vbCrLf &
                    "					DSC_LINHA," & vbCrLf &
                    "					DTA_ULT_ALTERACAO)" & vbCrLf &
                    "					VALUES(" & vbCrLf &
                    "					'008'," & vbCrLf &
                    "					3," & vbCrLf &
                    "					'VALOR DE VENDA'," & vbCrLf &
                    "					GETDATE())" & vbCrLf &
                    " END" & vbCrLf

            ' Label '011' has four fields: description, 'CÓDIGO DO PRODUTO (13 DÍGITOS)',
            ' description again at 3, and 'PREÇO' at 4. The literals have no N prefix, so SQL
            ' Server reads them as varchar and the accented letters are stored through the
            ' database's code page. A description containing an apostrophe would have to be
            ' written as two apostrophes inside these literals, because the values are embedded
            ' directly in the SQL text.
            sCmd += "IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '011') " & vbCrLf &
                    "BEGIN " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '011' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '011', " & vbCrLf &
                    "							    1, " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '011' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '011', " & vbCrLf &
                    "							    2, " & vbCrLf &
                    "							    'CÓDIGO DO PRODUTO (13 DÍGITOS)', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '011' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '011', " & vbCrLf &
                    "							    3, " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '011' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '011', " & vbCrLf &
                    "							    4, " & vbCrLf &
                    "							    'PREÇO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "END " & vbCrLf

            ' Label '012' has five fields: store description, product code, product description,
            ' product group, and product code again at 5. The duplicate code text at positions 2
            ' and 5 gives two distinct rows, because uniqueness here rests only on the label and
            ' IDE_SEQFIS pair, never on DSC_LINHA.
            sCmd += "IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '012') " & vbCrLf &
                    "BEGIN " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '012' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '012', " & vbCrLf &
                    "							    1, " & vbCrLf &
                    "							    'DESCRIÇÃO DA LOJA', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '012' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '012', " & vbCrLf &
                    "							    2, " & vbCrLf &
                    "							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '012' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '012', " & vbCrLf &
                    "							    3, " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '012' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '012', " & vbCrLf &
                    "							    4, " & vbCrLf &
                    "							    'GRUPO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    "										   WHERE  " & vbCrLf &
                    "										   NRO_ETIQUETA = '012' AND IDE_SEQFIS =5 )  " & vbCrLf &
                    "		BEGIN " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "								NRO_ETIQUETA, " & vbCrLf &
                    "								IDE_SEQFIS, " & vbCrLf &
                    "								DSC_LINHA, " & vbCrLf &
                    "								DTA_ULT_ALTERACAO) " & vbCrLf &
                    "									VALUES( " & vbCrLf &
                    "							    '012', " & vbCrLf &
                    "							    5, " & vbCrLf &
                    "							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    "							    GETDATE()) " & vbCrLf &
                    "			  " & vbCrLf &
                    "		END " & vbCrLf &
                    "END " & vbCrLf

            ' Label '013' has three fields: product code, then description at positions 2 and 3.
            ' Its first inner check is written as IDE_SEQFIS = 1 with spaces and the rest as =2
            ' and =3. Spacing around the operator does not matter in T-SQL.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '013') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '013' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '013', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '013' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '013', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '013' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '013', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '014' has four fields: store name, product code, and description at positions
            ' 3 and 4. As in every guarded block, the outer END closes only this label's section.
            ' A field added after it would no longer depend on '014' existing in TB_ETIQUETAS.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '014') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '014' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '014', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'NOME DA LOJA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '014' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '014', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '014' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '014', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '014' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '014', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '015' has four fields: store name, product code, description and 'VALOR
            ' VENDA'. The layout is the same as label '049' further down. The two blocks are
            ' separate texts, so changing one does not change the other.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '015') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '015' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '015', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'NOME DA LOJA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '015' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '015', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '015' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '015', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '015' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '015', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'VALOR VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '016' has three fields: product code, description and sale value, the same
            ' order used for '061'. If the label row is missing, none of the three rows is created
            ' on this run.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '016') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '016' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '016', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '016' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '016', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '016' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '016', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'VALOR DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '017' has three fields, with prices before the text: sale value at 1, 'VALOR
            ' DE PROMOÇÃO' at 2 and description at 3. The order of IDE_SEQFIS is the only ordering
            ' information stored here, so keeping these numbers is what keeps the prices first.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '017') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '017' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '017', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'VALOR DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '017' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '017', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'VALOR DE PROMOÇÃO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '017' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '017', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '018' has four fields: product code, description, sale value and promotional
            ' value. Example: the label exists and rows 1 to 3 are present from an earlier run, so
            ' only seq 4 with 'VALOR DE PROMOÇÃO' is added.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '018') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '018' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '018', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '018' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '018', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '018' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '018', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'VALOR DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '018' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '018', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'VALOR DE PROMOÇÃO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '019' has four fields: product code, description at positions 2 and 3, and
            ' sale value at 4. Its layout matches '001'; the blocks are independent copies.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '019') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '019' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '019', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '019' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '019', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '019' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '019', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '019' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '019', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'VALOR DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '020' has five fields: product code, description at 2 and 3, 'DE' at 4 and
            ' 'POR ' at 5. The last literal keeps a trailing space inside the quotes, so the
            ' stored text is four characters, unlike the 'POR' stored for '054', '057' and '060'.
            ' SQL Server's equality comparison ignores trailing spaces, so a filter on DSC_LINHA =
            ' 'POR' matches both forms, while a length check does not.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '020') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '020' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '020', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '020' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '020', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '020' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '020', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '020' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '020', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'DE', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '020' AND IDE_SEQFIS =5 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '020', " & vbCrLf &
                    " 							    5, " & vbCrLf &
                    " 							    'POR ', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '021' has three fields: description, product code and 'PREÇO'. This is the
            ' last block before the jump to label '030'. Codes '022' to '029' get no rows from
            ' this batch.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '021') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '021' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '021', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '021' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '021', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '021' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '021', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'PREÇO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '030' has four fields: product code, description at 2 and 3, and 'PREÇO DE
            ' VENDA' at 4. The fourth inner IF is indented with spaces instead of tabs, which is
            ' whitespace only. Labels '033', '036' and '039' repeat this exact list.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '030') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '030' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '030', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '030' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '030', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '030' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '030', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    "      IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '030' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '030', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'PREÇO DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '031' has four fields: company name, product code, description and 'PREÇO DE
            ' VENDA'. Labels '034', '037' and '040' repeat this list. Each copy is its own guarded
            ' block, so one label can exist in TB_ETIQUETAS and receive rows while the others are
            ' skipped.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '031') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '031' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '031', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'NOME DA EMPRESA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '031' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '031', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '031' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '031', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    "      IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '031' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '031', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'PREÇO DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '032' has four fields: product code, description, sale value and promotional
            ' value. Labels '035' and '038' repeat this list. Here several lines end in two spaces
            ' and some end right after the closing parenthesis. Every line still ends in vbCrLf,
            ' which is what separates the tokens.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '032')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '032' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '032',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '032' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '032',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '032' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '032',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'VALOR DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '032' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '032',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'VALOR DE PROMOÇÃO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END  " & vbCrLf

            ' Label '033' repeats the list of '030': product code, description twice, and 'PREÇO
            ' DE VENDA'. Its BEGIN and END lines start without a leading space; that is harmless,
            ' because each follows a line break.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '033')  " & vbCrLf &
                    "BEGIN  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '033' AND IDE_SEQFIS = 1)" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '033',  " & vbCrLf &
                    "							    1,  " & vbCrLf &
                    "							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '033' AND IDE_SEQFIS =2 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '033',  " & vbCrLf &
                    "							    2,  " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '033' AND IDE_SEQFIS =3 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '033',  " & vbCrLf &
                    "							    3,  " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "     IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '033' AND IDE_SEQFIS =4 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '033',  " & vbCrLf &
                    "							    4,  " & vbCrLf &
                    "							    'PREÇO DE VENDA',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "END  " & vbCrLf

            ' Label '034' repeats the list of '031': company name, product code, description and
            ' 'PREÇO DE VENDA'. The fragment opens with two spaces and closes with END followed
            ' directly by vbCrLf. The next fragment starts on a fresh line either way.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '034')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '034' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '034',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'NOME DA EMPRESA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '034' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '034',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '034' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '034',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    "      IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '034' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '034',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'PREÇO DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '035' repeats the list of '032': product code, description, sale value and
            ' 'VALOR DE PROMOÇÃO'. Each inner insert sets DTA_ULT_ALTERACAO from GETDATE() on the
            ' server, so the stamp is the database server's clock, not the client's.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '035')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '035' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '035',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '035' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '035',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '035' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '035',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'VALOR DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '035' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '035',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'VALOR DE PROMOÇÃO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END  " & vbCrLf

            ' Label '036' repeats the list of '030': product code, description at 2 and 3, and
            ' 'PREÇO DE VENDA' at 4. It is guarded like the others, so without the label row the
            ' four checks never run.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '036')  " & vbCrLf &
                    "BEGIN  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '036' AND IDE_SEQFIS = 1)" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '036',  " & vbCrLf &
                    "							    1,  " & vbCrLf &
                    "							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '036' AND IDE_SEQFIS =2 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '036',  " & vbCrLf &
                    "							    2,  " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '036' AND IDE_SEQFIS =3 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '036',  " & vbCrLf &
                    "							    3,  " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "     IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '036' AND IDE_SEQFIS =4 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '036',  " & vbCrLf &
                    "							    4,  " & vbCrLf &
                    "							    'PREÇO DE VENDA',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "END  " & vbCrLf

            ' Label '037' repeats the list of '031': company name, product code, description and
            ' 'PREÇO DE VENDA'. Example: if only seq 1 and 2 exist for '037', this block adds seq
            ' 3 and 4 and leaves the first two rows, and their dates, unchanged.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '037')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '037' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '037',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'NOME DA EMPRESA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '037' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '037',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '037' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '037',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    "      IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '037' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '037',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'PREÇO DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '038' repeats the list of '032': product code, description, sale value and
            ' promotional value. As everywhere, existing rows are never updated, so a database
            ' seeded with older texts keeps them after this batch runs.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '038')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '038' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '038',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '038' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '038',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '038' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '038',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'VALOR DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '038' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '038',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'VALOR DE PROMOÇÃO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END  " & vbCrLf

            ' Label '039' repeats the list of '030': product code, description twice, and 'PREÇO
            ' DE VENDA'. This is the fourth copy of that layout in the batch; a change meant for
            ' all of them has to be made in each copy.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '039')  " & vbCrLf &
                    "BEGIN  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '039' AND IDE_SEQFIS = 1)" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '039',  " & vbCrLf &
                    "							    1,  " & vbCrLf &
                    "							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '039' AND IDE_SEQFIS =2 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '039',  " & vbCrLf &
                    "							    2,  " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '039' AND IDE_SEQFIS =3 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '039',  " & vbCrLf &
                    "							    3,  " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "     IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '039' AND IDE_SEQFIS =4 )" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '039',  " & vbCrLf &
                    "							    4,  " & vbCrLf &
                    "							    'PREÇO DE VENDA',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "END  " & vbCrLf

            ' Label '040' repeats the list of '031': company name, product code, description and
            ' 'PREÇO DE VENDA'. Like '034' and '037', it ends with END directly followed by
            ' vbCrLf.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '040')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '040' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '040',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'NOME DA EMPRESA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '040' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '040',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '040' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '040',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    "      IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '040' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '040',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'PREÇO DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '041' has three fields, written without accents: 'CODIGO DO PRODUTO',
            ' 'DESCRICAO DO PRODUTO' and 'VALOR DE VENDA'. These strings differ from the accented
            ' 'CÓDIGO DO PRODUTO' stored for other labels. Whether the two spellings compare as
            ' equal in SQL depends on the column's collation being accent-insensitive. The outer
            ' BEGIN line is indented more than usual, which is whitespace only.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '041')  " & vbCrLf &
                    "     BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '041' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '041',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'CODIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '041' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '041',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'DESCRICAO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '041' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '041',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'VALOR DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '042' repeats the unaccented three-field list of '041': product code,
            ' description and sale value. The two blocks are identical apart from the label code.
            ' Searching the batch for one label's code finds only its own block.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '042')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '042' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '042',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'CODIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '042' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '042',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'DESCRICAO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '042' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '042',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'VALOR DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '043' has five fields: technical description, sale value, complementary unit
            ' of measure, product code, and 'DURACAO DO PRODUTO GRUPO' at 5. Like '041', its texts
            ' are unaccented. Positions 1 to 4 are the same as in '044' and '046'; only the fifth
            ' text differs among the three.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '043')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '043' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '043',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'DESCRICAO TECNICA DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '043' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '043',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'VALOR DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '043' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '043',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'UNIDADE DE MEDIDA COMPLEMENTAR',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '043' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '043',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'CODIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '043' AND IDE_SEQFIS =5 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '043',  " & vbCrLf &
                    " 							    5,  " & vbCrLf &
                    " 							    'DURACAO DO PRODUTO GRUPO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '044' shares the first four fields of '043' (technical description, sale
            ' value, complementary unit, product code). The fifth field is 'DATA VENCIMENTO'
            ' instead of a duration. Example: on a database holding rows 1 to 4 for '044', only
            ' the seq 5 row is inserted.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '044')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '044' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '044',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'DESCRICAO TECNICA DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '044' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '044',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'VALOR DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '044' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '044',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'UNIDADE DE MEDIDA COMPLEMENTAR',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '044' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '044',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'CODIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '044' AND IDE_SEQFIS =5 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '044',  " & vbCrLf &
                    " 							    5,  " & vbCrLf &
                    " 							    'DATA VENCIMENTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '045' has a single field, 'INFORMAÇÕES DO PRODUTO', at seq 1. With only one
            ' inner statement, the BEGIN and END are not needed for correct behaviour today. A
            ' second field added here must go inside them to stay conditional on '045' existing in
            ' TB_ETIQUETAS.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '045')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '045' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '045',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'INFORMAÇÕES DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '046' has five fields: technical description, sale value, complementary unit,
            ' product code and 'DURACAO DO PRODUTO'. Compared with '043', only the fifth text
            ' differs, which lacks the word GRUPO. This block ends with END followed by a space
            ' before the line break.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '046')  " & vbCrLf &
                    " BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '046' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '046',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'DESCRICAO TECNICA DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '046' AND IDE_SEQFIS =2 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '046',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'VALOR DE VENDA',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '046' AND IDE_SEQFIS =3 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '046',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'UNIDADE DE MEDIDA COMPLEMENTAR',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '046' AND IDE_SEQFIS =4 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '046',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'CODIGO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '046' AND IDE_SEQFIS =5 )" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '046',  " & vbCrLf &
                    " 							    5,  " & vbCrLf &
                    " 							    'DURACAO DO PRODUTO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END " & vbCrLf

            ' Label '047' has four fields whose texts name buyer and address data rather than
            ' product data: buyer name, 'ENDEREÇO', 'BAIRRO E CIDADE' and 'DOCUMENTO E UF'. Its
            ' inner checks use spaced equality, such as IDE_SEQFIS = 2, which behaves the same as
            ' the unspaced form.
            sCmd += "  IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '047')  " & vbCrLf &
                    "  BEGIN  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '047' AND IDE_SEQFIS = 1)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '047',  " & vbCrLf &
                    " 							    1,  " & vbCrLf &
                    " 							    'NOME COMPRADOR',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '047' AND IDE_SEQFIS = 2)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '047',  " & vbCrLf &
                    " 							    2,  " & vbCrLf &
                    " 							    'ENDEREÇO',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '047' AND IDE_SEQFIS = 3)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '047',  " & vbCrLf &
                    " 							    3,  " & vbCrLf &
                    " 							    'BAIRRO E CIDADE',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    " 										   WHERE   " & vbCrLf &
                    " 										   NRO_ETIQUETA = '047' AND IDE_SEQFIS = 4)" & vbCrLf &
                    " 		BEGIN  " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    " 								NRO_ETIQUETA,  " & vbCrLf &
                    " 								IDE_SEQFIS,  " & vbCrLf &
                    " 								DSC_LINHA,  " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    " 									VALUES(  " & vbCrLf &
                    " 							    '047',  " & vbCrLf &
                    " 							    4,  " & vbCrLf &
                    " 							    'DOCUMENTO E UF',  " & vbCrLf &
                    " 							    GETDATE())  " & vbCrLf &
                    " 			   " & vbCrLf &
                    " 		END  " & vbCrLf &
                    " END" & vbCrLf

            ' Label '048' has five fields: store description, product description at 2 and 3,
            ' product code at 4 and 'PREÇO' at 5. Label '058' repeats this list exactly. Label
            ' '056' matches it except for 'BARRA' at position 3.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '048') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '048' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '048', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'DESCRIÇÃO DA LOJA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '048' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '048', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '048' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '048', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '048' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '048', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '048' AND IDE_SEQFIS =5 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '048', " & vbCrLf &
                    " 							    5, " & vbCrLf &
                    " 							    'PREÇO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '049' has four fields: store name, product code, description and 'VALOR
            ' VENDA', the same list as '015'. If '049' is missing from TB_ETIQUETAS, none of the
            ' four rows is inserted on this run.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '049') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '049' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '049', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'NOME DA LOJA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '049' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '049', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '049' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '049', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '049' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '049', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'VALOR VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '050' has three fields: product code, description and 'VALOR VENDA'. It uses
            ' the shorter 'VALOR VENDA' wording, so a search on DSC_LINHA for 'VALOR DE VENDA'
            ' does not find this row.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '050') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '050' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '050', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '050' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '050', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '050' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '050', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'VALOR VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '051' has five fields: store name, product code, description at 3 and 4, and
            ' sale value at 5. The fragment uses space indentation and blank lines made of a
            ' single space before vbCrLf. That whitespace does not change the statements, and the
            ' guarded inserts work as in the tab-indented blocks.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '051') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '051' AND IDE_SEQFIS = 1) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '051', " & vbCrLf &
                    "             1, " & vbCrLf &
                    "             'NOME DA LOJA', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '051' AND IDE_SEQFIS = 2) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "    INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '051', " & vbCrLf &
                    "             2, " & vbCrLf &
                    "             'CÓDIGO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '051' AND IDE_SEQFIS = 3) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '051', " & vbCrLf &
                    "             3, " & vbCrLf &
                    "             'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '051' AND IDE_SEQFIS = 4) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '051', " & vbCrLf &
                    "             4, " & vbCrLf &
                    "             'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '051' AND IDE_SEQFIS = 5) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '051', " & vbCrLf &
                    "             5, " & vbCrLf &
                    "             'VALOR DE VENDA', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    " END " & vbCrLf

            ' Label '052' repeats the five-field list of '051', except that seq 1 holds 'NOME DA
            ' LOJA (V)'. The parenthesised suffix is part of the stored text. It appears again at
            ' seq 1 of '057'.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '052') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '052' AND IDE_SEQFIS = 1) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '052', " & vbCrLf &
                    "             1, " & vbCrLf &
                    "             'NOME DA LOJA (V)', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '052' AND IDE_SEQFIS = 2) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "    INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '052', " & vbCrLf &
                    "             2, " & vbCrLf &
                    "             'CÓDIGO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '052' AND IDE_SEQFIS = 3) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '052', " & vbCrLf &
                    "             3, " & vbCrLf &
                    "             'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '052' AND IDE_SEQFIS = 4) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '052', " & vbCrLf &
                    "             4, " & vbCrLf &
                    "             'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '052' AND IDE_SEQFIS = 5) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '052', " & vbCrLf &
                    "             5, " & vbCrLf &
                    "             'VALOR DE VENDA', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    " END " & vbCrLf

            ' Label '053' has four fields: store name, product code, description and 'PREÇO DO
            ' PRODUTO'. For seq 2 to 4 the NOT EXISTS subquery is written on one line. The test is
            ' the same as the multi-line form: it looks for a row with this label and sequence.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '053') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '053' AND IDE_SEQFIS = 1) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '053', " & vbCrLf &
                    "             1, " & vbCrLf &
                    "             'NOME DA LOJA', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS WHERE NRO_ETIQUETA = '053' AND IDE_SEQFIS = 2) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "    INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '053', " & vbCrLf &
                    "             2, " & vbCrLf &
                    "             'CÓDIGO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS WHERE NRO_ETIQUETA = '053' AND IDE_SEQFIS = 3) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '053', " & vbCrLf &
                    "             3, " & vbCrLf &
                    "             'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  WHERE NRO_ETIQUETA = '053' AND IDE_SEQFIS = 4) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '053', " & vbCrLf &
                    "             4, " & vbCrLf &
                    "             'PREÇO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '054' has four fields: description at 1 and 2, 'DE' at 3 and 'POR' at 4. The
            ' last literal has no trailing space, unlike the 'POR ' stored for '020'.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '054') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '054' AND IDE_SEQFIS = 1) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '054', " & vbCrLf &
                    "             1, " & vbCrLf &
                    "             'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS WHERE NRO_ETIQUETA = '054' AND IDE_SEQFIS = 2) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "    INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '054', " & vbCrLf &
                    "             2, " & vbCrLf &
                    "             'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS WHERE NRO_ETIQUETA = '054' AND IDE_SEQFIS = 3) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '054', " & vbCrLf &
                    "             3, " & vbCrLf &
                    "             'DE', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  WHERE NRO_ETIQUETA = '054' AND IDE_SEQFIS = 4) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '054', " & vbCrLf &
                    "             4, " & vbCrLf &
                    "             'POR', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '055' has two fields: description at 1 and 'PREÇO DE VENDA' at 2. Example: on
            ' an empty field table with '055' present, two rows are inserted. If the label is
            ' absent, none are.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '055')  " & vbCrLf &
                    "BEGIN  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '055' AND IDE_SEQFIS = 1)" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '055',  " & vbCrLf &
                    "							    1,  " & vbCrLf &
                    "							    'DESCRIÇÃO DO PRODUTO',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "     IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS   " & vbCrLf &
                    "										   WHERE   " & vbCrLf &
                    "										   NRO_ETIQUETA = '055' AND IDE_SEQFIS =2)" & vbCrLf &
                    "		BEGIN  " & vbCrLf &
                    "				INSERT INTO TB_ETIQUETA_CAMPOS(  " & vbCrLf &
                    "								NRO_ETIQUETA,  " & vbCrLf &
                    "								IDE_SEQFIS,  " & vbCrLf &
                    "								DSC_LINHA,  " & vbCrLf &
                    "								DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "									VALUES(  " & vbCrLf &
                    "							    '055',  " & vbCrLf &
                    "							    2,  " & vbCrLf &
                    "							    'PREÇO DE VENDA',  " & vbCrLf &
                    "							    GETDATE())  " & vbCrLf &
                    "			   " & vbCrLf &
                    "		END  " & vbCrLf &
                    "END  " & vbCrLf

            ' Label '056' has five fields: store description, product description, 'BARRA' at 3,
            ' product code at 4 and 'PREÇO' at 5. Apart from position 3, the list is the same as
            ' '048' and '058'.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '056') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '056' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '056', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'DESCRIÇÃO DA LOJA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '056' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '056', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '056' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '056', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'BARRA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '056' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '056', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '056' AND IDE_SEQFIS =5 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '056', " & vbCrLf &
                    " 							    5, " & vbCrLf &
                    " 							    'PREÇO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '057' has five fields: 'NOME DA LOJA (V)', product code, description, 'DE' at
            ' 4 and 'POR' at 5. Its formatting follows '051' and '052', with space indentation and
            ' single-space blank lines.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '057') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '057' AND IDE_SEQFIS = 1) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '057', " & vbCrLf &
                    "             1, " & vbCrLf &
                    "             'NOME DA LOJA (V)', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '057' AND IDE_SEQFIS = 2) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "    INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '057', " & vbCrLf &
                    "             2, " & vbCrLf &
                    "             'CÓDIGO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '057' AND IDE_SEQFIS = 3) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '057', " & vbCrLf &
                    "             3, " & vbCrLf &
                    "             'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '057' AND IDE_SEQFIS = 4) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '057', " & vbCrLf &
                    "             4, " & vbCrLf &
                    "             'DE', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    "    IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       NRO_ETIQUETA = '057' AND IDE_SEQFIS = 5) " & vbCrLf &
                    "    BEGIN " & vbCrLf &
                    "       INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    "             NRO_ETIQUETA, " & vbCrLf &
                    "             IDE_SEQFIS, " & vbCrLf &
                    "             DSC_LINHA, " & vbCrLf &
                    "             DTA_ULT_ALTERACAO) " & vbCrLf &
                    "          VALUES( " & vbCrLf &
                    "             '057', " & vbCrLf &
                    "             5, " & vbCrLf &
                    "             'POR', " & vbCrLf &
                    "             GETDATE()) " & vbCrLf &
                    "    END " & vbCrLf &
                    " " & vbCrLf &
                    " END " & vbCrLf

            ' Label '058' repeats the list of '048' exactly: store description, description at 2
            ' and 3, product code at 4 and 'PREÇO' at 5. The copies are separate, so a text change
            ' made in one block leaves the other unchanged.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '058') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '058' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '058', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'DESCRIÇÃO DA LOJA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '058' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '058', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '058' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '058', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '058' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '058', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '058' AND IDE_SEQFIS =5 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '058', " & vbCrLf &
                    " 							    5, " & vbCrLf &
                    " 							    'PREÇO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '059' has four fields: description at 1 and 2, 'BARRA' at 3 and 'PREÇO' at 4.
            ' Like every guarded block, it inserts only the sequences that are missing for '059'
            ' and leaves present ones untouched.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '059') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '059' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '059', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '059' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '059', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '059' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '059', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'BARRA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '059' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '059', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'PREÇO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '060' has three fields: description, 'DE' at 2 and 'POR' at 3. These texts
            ' match the tail of '057', but at different positions (2 and 3 here, 4 and 5 there).
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '060') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '060' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '060', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '060' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '060', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DE', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '060' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '060', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'POR', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '061' has three fields: product code, description and sale value, the same
            ' list as '016'. If the label row is absent, the three checks are skipped together.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '061') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '061' AND IDE_SEQFIS = 1)  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '061', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '061' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '061', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '061' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '061', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'VALOR DE VENDA', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Label '062' has four fields: description at 1 and 2, product code at 3 and 'PREÇO'
            ' at 4. This is the last block appended. The batch therefore ends with END followed by
            ' a space and a line break.
            sCmd += " IF EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '062') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '062' AND IDE_SEQFIS =1 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '062', " & vbCrLf &
                    " 							    1, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '062' AND IDE_SEQFIS =2 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '062', " & vbCrLf &
                    " 							    2, " & vbCrLf &
                    " 							    'DESCRIÇÃO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '062' AND IDE_SEQFIS =3 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '062', " & vbCrLf &
                    " 							    3, " & vbCrLf &
                    " 							    'CÓDIGO DO PRODUTO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " 		IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETA_CAMPOS  " & vbCrLf &
                    " 										   WHERE  " & vbCrLf &
                    " 										   NRO_ETIQUETA = '062' AND IDE_SEQFIS =4 )  " & vbCrLf &
                    " 		BEGIN " & vbCrLf &
                    " 				INSERT INTO TB_ETIQUETA_CAMPOS( " & vbCrLf &
                    " 								NRO_ETIQUETA, " & vbCrLf &
                    " 								IDE_SEQFIS, " & vbCrLf &
                    " 								DSC_LINHA, " & vbCrLf &
                    " 								DTA_ULT_ALTERACAO) " & vbCrLf &
                    " 									VALUES( " & vbCrLf &
                    " 							    '062', " & vbCrLf &
                    " 							    4, " & vbCrLf &
                    " 							    'PREÇO', " & vbCrLf &
                    " 							    GETDATE()) " & vbCrLf &
                    " 			  " & vbCrLf &
                    " 		END " & vbCrLf &
                    " END " & vbCrLf

            ' Assigning to the function name sets the return value, and reaching this line means
            ' the full text was built. The batch contains only IF, BEGIN, END and INSERT
            ' statements and no GO separators, which SqlCommand does not accept, so it can be sent
            ' as one command text. Running it again after every listed row exists inserts nothing.
            Alimenta_Etiqueta_Campos = sCmd
        Catch ex As Exception
            ' On any exception the function returns String.Empty rather than partial text, so a
            ' caller never receives a half-built batch. The exception held in ex is not logged or
            ' rethrown, so its details are lost here.
            Alimenta_Etiqueta_Campos = String.Empty
        End Try
    End Function

End Class
