' Builds T-SQL seed scripts as strings for filling lookup tables with default rows; none of these
' functions touches a database, so the caller must execute the returned text. The functions share
' no state and can be called in any order. Each script guards itself so that running it again does
' not duplicate rows. Some scripts guard on the table being empty, and others guard on each key
' separately. GETDATE() is evaluated by the server when the script runs, not when the string is
' built.
Partial Public Class Script

    ''' <summary>
    ''' Returns one batch that inserts 20 TB_CFOP rows: ten with FLAG_CFOP 'E' for codes starting
    ''' with 1 or 2, and ten with 'S' for codes starting with 5 or 6.
    ''' </summary>
    Public Shared Function Alimenta_CFOP() As String
        Try
            ' The guard is all-or-nothing. If TB_CFOP holds even one row, none of the 20 inserts
            ' run, so a table missing only some of these codes is not completed. Running the
            ' script twice on an empty table adds the 20 rows only the first time.
            Dim Str_Sql As String = "IF ((SELECT COUNT(*) FROM TB_CFOP) = 0 )
BEGIN 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'1102',  
		'COMPRAS',  
		'C',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'1152',  
		'TRANSFERENCIA',  
		'T',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'1202',  
		'DEVOLUÇÃO',  
		'D',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'1917',  
		'COMPRA CONSIGNAÇÃO',  
		'C',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'1949',  
		'OUTRAS ENTRADA',  
		'O',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'2102',  
		'COMPRA (F)',  
		'C',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'2152',  
		'TRANSFERENCIA (F)',  
		'T',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'2202',  
		'DEVOLUÇÃO ENTRADA (F)',  
		'D',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'2917',  
		'COMPRA CONSIGNAÇÃO (F)',  
		'C',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'2949',  
		'OUTRAS ENTRADA (F)',  
		'O',  
		'E') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'5102',  
		'VENDA',  
		'V',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'5152',  
		'TRANSFERENCIA',  
		'T',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'5202',  
		'DEVOLUÇÃO',  
		'D',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'5918',  
		'DEVOLUÇÃO CONSIGNAÇÃO',  
		'C',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'5910',  
		'BRINDE',  
		'O',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'6102',  
		'VENDA (F)',  
		'V',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'6152',  
		'TRANSFERENCIA (F)',  
		'T',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'6202',  
		'DEVOLUÇÃO (F)',  
		'D',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'6918',  
		'DEVOLUÇÃO CONSIGNAÇÃO (F)',  
		'C',  
		'S') 
 
		INSERT INTO TB_CFOP( 
		COD_CFOP,  
		DSC_CFOP,  
		TIP_CFOP,  
		FLAG_CFOP) 
		VALUES ( 
		'6910',  
		'BRINDE (F)',  
		'O',  
		'S') 
END
"
            ' Only the text is returned. Whether and when it runs is decided by the caller.
            Return Str_Sql
        Catch ex As Exception
            ' On the catch path the caller receives String.Empty instead of an exception.
            Return String.Empty
        Finally
        End Try

    End Function
    ''' <summary>
    ''' Seeds a single TB_CLASSIFICACAO row with key 'ZZ'. This function has no Try block, unlike
    ''' the CFOP and cheque builders.
    ''' </summary>
    Public Shared Function Alimenta_Classificacao() As String

        ' The guard checks this one key rather than counting rows. The row is therefore added even
        ' when the table already holds other classifications, and it is never added twice.
        Dim Str_Sql As String = " IF NOT EXISTS(SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = 'ZZ') 
 BEGIN 
       INSERT INTO TB_CLASSIFICACAO ( 
                   COD_CLASSIFICACAO, 
                   DSC_CLASSIFICACAO, 
                   DTA_ULT_ALTERACAO) 
                   VALUES( 
                   'ZZ', 
                   '00000000', 
                   GETDATE()) 
 END 
"

        Return Str_Sql

    End Function
    ''' <summary>
    ''' Builds the TB_COFINS script by appending 18 independent IF NOT EXISTS blocks: nine codes,
    ''' each once with FLAG_COFINS 'S' and once with 'E'. Every row gets PER_COFINS 0.
    ''' </summary>
    Public Shared Function Alimenta_Cofins() As String

        ' Each block tests the pair of COD_COFINS and FLAG_COFINS, not the code alone. For
        ' example, if the table already has ('01','S'), the first block skips, but the block for
        ' ('01','E') still inserts. A new code therefore needs two blocks, one per flag.
        Dim Str_Sql As String
        ' Each fragment ends with a line break after END, so the next appended IF starts on its
        ' own line of the batch.
        Str_Sql = "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '01' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '01',0,'S',GETDATE())
END	
"
        ' Blocks do not depend on one another. A missing pair is inserted even if all the others
        ' exist, which makes the script fill gaps on a partly seeded table.
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '04' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '04',0,'S',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '06' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '06',0,'S',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '49' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '49',0,'S',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '50' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '50',0,'S',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '51' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '51',0,'S',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '70' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '70',0,'S',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '71' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '71',0,'S',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '99' AND FLAG_COFINS = 'S')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '99',0,'S',GETDATE())
END	
"
        ' From here the same nine codes repeat with FLAG_COFINS 'E', in the same order as the 'S'
        ' group above.
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '01' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '01',0,'E',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '04' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '04',0,'E',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '06' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '06',0,'E',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '49' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '49',0,'E',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '50' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '50',0,'E',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '51' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '51',0,'E',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '70' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '70',0,'E',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '71' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '71',0,'E',GETDATE())
END	
"
        Str_Sql += "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '99' AND FLAG_COFINS = 'E')
BEGIN
		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (
						   '99',0,'E',GETDATE())
END	
"
        ' The concatenated batch is returned whole. There is no Try block, so any exception would
        ' propagate to the caller.
        Return Str_Sql

    End Function
    ''' <summary>
    ''' Returns a batch that seeds TB_CONSULTA_CHEQUE with nine rows, each with a two-letter code
    ''' and status_consulta_cheque 'I'. It uses the same whole-table guard as Alimenta_CFOP.
    ''' </summary>
    Public Shared Function Alimenta_Consulta_Cheque() As String

        Try
            ' The COUNT(*) = 0 test means the nine inserts run only on an empty table. A table
            ' holding any row, including one of these codes, receives nothing, and repeated runs
            ' never duplicate rows.
            Dim Str_Sql As String = " IF (SELECT COUNT(*) FROM TB_CONSULTA_CHEQUE) = 0 
 BEGIN 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                 values( 
        'CE','ChecjExpress','I') 
 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                  values( 
        'CB','Cheque BOM','I') 
 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                values( 
        'CQ','Cheque Quente','I') 
 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                  values( 
        'CP','ChequePre','I') 
 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                  values( 
        'P2','ChequePre V2','I') 
 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                  values( 
        'CO','Consulta','I') 
 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                  values( 
        'IC','InfoCheck','I') 
 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                  values( 
        'SP','SPConsult','I') 
 
        insert into tb_consulta_cheque 
        (cod_consulta_cheque,dsc_consulta_cheque,status_consulta_cheque) 
                  values( 
        'TF','Tef','I') 
 END 
"
            ' As with the other builders, the caller is responsible for executing this text.
            Return Str_Sql
        Catch ex As Exception
            ' The catch path returns String.Empty rather than raising, matching Alimenta_CFOP.
            Return String.Empty
        Finally
        End Try

    End Function

End Class
