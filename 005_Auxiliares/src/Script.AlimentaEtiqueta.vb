' Builds one T-SQL batch that seeds TB_ETIQUETAS with a fixed set of rows keyed by NRO_ETIQUETA,
' and returns it as text without running it. Alimenta_Etiqueta appends one self-contained block
' per key to a local string, in ascending key order. Each block inserts its row only when no row
' with that key exists, so running the batch again adds nothing new. The blocks for '006' and
' '011' are the only ones that also change an existing row, by resetting its FLG_BARRA. The only
' state is the local string, and no block reads anything another block writes.
Partial Public Class Script

    ''' <summary>
    ''' Shared, so callers need no Script instance. The result is either the whole batch or
    ''' String.Empty; nothing in between is ever returned. Each call rebuilds the text from scratch.
    ''' The SQL contains no parameters or outside values, so every call yields identical text, and
    ''' the database it runs against decides which blocks actually insert.
    ''' </summary>
    Public Shared Function Alimenta_Etiqueta() As String
        ' Only string concatenation runs inside this Try, and _SQL is returned only after the last
        ' block. Any exception therefore skips the Return below and reaches the Catch, so a
        ' half-built batch can never escape to the caller.
        Try

            ' Accumulates the batch. Blocks are appended in the order the server will run them,
            ' which is ascending NRO_ETIQUETA. Starting from an empty string means the first +=
            ' simply yields the first block's text.
            Dim _SQL As String = ""

            ' Template for every block that follows. IF NOT EXISTS runs the SELECT on NRO_ETIQUETA
            ' = '001'. When it finds no row, the BEGIN…END body inserts the row; when it finds
            ' one, the whole body is skipped and the existing row keeps all of its values,
            ' including DTA_ULT_ALTERACAO. The eight names in the column list pair by position
            ' with the eight VALUES: '001'→NRO_ETIQUETA, '26MM X 16MM'→DSC_TAMANHO,
            ' 'WINDOWS'→DSC_IMPRESSORA, ''→DSC_OBSERVACAO, '0'→FLG_ETIQUETA, 5→QTD_ETIQUETAS,
            ' 'N'→FLG_BARRA, GETDATE()→DTA_ULT_ALTERACAO. Adding a column means adding it to both
            ' lists at the same position.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '001') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '001', " & vbCrLf & _
                    " 					 '26MM X 16MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 5, " & vbCrLf & _
                    "                'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '002' gets '34MM X 23MM', 'IMPRESSORA PPLA', FLG_ETIQUETA '1', QTD_ETIQUETAS 3
            ' and FLG_BARRA 'S'. Every row in this batch pairs the printer text with FLG_ETIQUETA
            ' the same way: 'WINDOWS' (or 'WINDOWS (7 COLUNAS)') with '0', 'IMPRESSORA PPLA' with
            ' '1', and 'IMPRESSORA PPLB' with '2'. A new block should follow the same pairing so
            ' the seeded data stays consistent.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '002') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "               FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '002', " & vbCrLf & _
                    " 					 '34MM X 23MM', " & vbCrLf & _
                    " 					 'IMPRESSORA PPLA', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '1', " & vbCrLf & _
                    " 					 3, " & vbCrLf & _
                    "               'S', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '003' is the only row in this batch with a non-empty DSC_OBSERVACAO apart from
            ' '047'; it stores 'COM GAP' as written. The other values are '104MM X 30MM',
            ' 'IMPRESSORA PPLA', '1', QTD_ETIQUETAS 1 and FLG_BARRA 'N'. A row that already exists
            ' under '003' keeps whatever observation text it has.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '003') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "               FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '003', " & vbCrLf & _
                    " 					 '104MM X 30MM', " & vbCrLf & _
                    " 					 'IMPRESSORA PPLA', " & vbCrLf & _
                    " 					 'COM GAP', " & vbCrLf & _
                    " 					 '1', " & vbCrLf & _
                    " 					 1, " & vbCrLf & _
                    "               'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '004' has '50MM X 38MM' on 'WINDOWS' with FLG_ETIQUETA '0', QTD_ETIQUETAS 5 and
            ' FLG_BARRA 'S'. As in every block, FLG_ETIQUETA is written as a quoted literal and
            ' QTD_ETIQUETAS as a bare integer. Keep each value in the same literal form when
            ' copying this block.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '004') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "               FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '004', " & vbCrLf & _
                    " 					 '50MM X 38MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 5, " & vbCrLf & _
                    "               'S', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '005' is the first 'IMPRESSORA PPLB' row: '104MM X 30MM', FLG_ETIQUETA '2',
            ' QTD_ETIQUETAS 1, FLG_BARRA 'S'. The extra tabs and spaces inside these string pieces
            ' become part of the SQL text only as whitespace between tokens, so the differing
            ' indentation between blocks has no effect on what the server does.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '005') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    "					               NRO_ETIQUETA, " & vbCrLf & _
                    "					               DSC_TAMANHO, " & vbCrLf & _
                    "					               DSC_IMPRESSORA, " & vbCrLf & _
                    "					               DSC_OBSERVACAO, " & vbCrLf & _
                    "					               FLG_ETIQUETA, " & vbCrLf & _
                    "					               QTD_ETIQUETAS, " & vbCrLf & _
                    "					               FLG_BARRA, " & vbCrLf & _
                    "					               DTA_ULT_ALTERACAO) " & vbCrLf & _
                    "					                  VALUES( " & vbCrLf & _
                    "					               '005', " & vbCrLf & _
                    "					               '104MM X 30MM', " & vbCrLf & _
                    "					               'IMPRESSORA PPLB', " & vbCrLf & _
                    "					               '', " & vbCrLf & _
                    "					               '2', " & vbCrLf & _
                    "					               1, " & vbCrLf & _
                    "					               'S', " & vbCrLf & _
                    "					               GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '006' carries the same values as '005' except FLG_BARRA 'N'. Unlike the plain
            ' blocks, it has an ELSE branch, so when '006' already exists the UPDATE overwrites
            ' FLG_BARRA with 'N' on every run. Either way, after this block succeeds the row has
            ' FLG_BARRA 'N'. The UPDATE leaves every other column alone, DTA_ULT_ALTERACAO
            ' included. The " " line after BEGIN adds only a blank line to the script.
            _SQL += " IF NOT EXISTS(SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '006') " & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    " " & vbCrLf & _
                    "		INSERT INTO TB_ETIQUETAS(" & vbCrLf & _
                    "					NRO_ETIQUETA," & vbCrLf & _
                    "					DSC_TAMANHO, " & vbCrLf & _
                    "					DSC_IMPRESSORA," & vbCrLf & _
                    "					DSC_OBSERVACAO," & vbCrLf & _
                    "					FLG_ETIQUETA," & vbCrLf & _
                    "					QTD_ETIQUETAS," & vbCrLf & _
                    "					FLG_BARRA," & vbCrLf & _
                    "					DTA_ULT_ALTERACAO)" & vbCrLf & _
                    "					VALUES(" & vbCrLf & _
                    "					'006'," & vbCrLf & _
                    "					'104MM X 30MM'," & vbCrLf & _
                    "					'IMPRESSORA PPLB'," & vbCrLf & _
                    "					''," & vbCrLf & _
                    "					'2'," & vbCrLf & _
                    "					1," & vbCrLf & _
                    "					'N'," & vbCrLf & _
                    "					GETDATE())" & vbCrLf & _
                    " END " & vbCrLf & _
                    " ELSE " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "        UPDATE TB_ETIQUETAS SET " & vbCrLf & _
                    "        FLG_BARRA = 'N' " & vbCrLf & _
                    "        WHERE " & vbCrLf & _
                    "        NRO_ETIQUETA = '006' " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '007' repeats '005' exactly, with '104MM X 30MM', 'IMPRESSORA PPLB', '2', 1 and
            ' 'S'. The guard checks only NRO_ETIQUETA, so identical size and printer values under
            ' different keys insert as separate rows. This block has no ELSE, so an existing '007'
            ' is left untouched.
            _SQL += " IF NOT EXISTS(SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '007')" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    " " & vbCrLf & _
                    "		INSERT INTO TB_ETIQUETAS(" & vbCrLf & _
                    "					NRO_ETIQUETA," & vbCrLf & _
                    "					DSC_TAMANHO, " & vbCrLf & _
                    "					DSC_IMPRESSORA," & vbCrLf & _
                    "					DSC_OBSERVACAO," & vbCrLf & _
                    "					FLG_ETIQUETA," & vbCrLf & _
                    "					QTD_ETIQUETAS," & vbCrLf & _
                    "					FLG_BARRA," & vbCrLf & _
                    "					DTA_ULT_ALTERACAO)" & vbCrLf & _
                    "					VALUES(" & vbCrLf & _
                    "					'007'," & vbCrLf & _
                    "					'104MM X 30MM'," & vbCrLf & _
                    "					'IMPRESSORA PPLB'," & vbCrLf & _
                    "					''," & vbCrLf & _
                    "					'2'," & vbCrLf & _
                    "					1," & vbCrLf & _
                    "					'S'," & vbCrLf & _
                    "					GETDATE())" & vbCrLf & _
                    " END " & vbCrLf

            ' Key '008' inserts '33MM X 23MM' on 'IMPRESSORA PPLB' with FLG_ETIQUETA '2',
            ' QTD_ETIQUETAS 3 and FLG_BARRA 'S'. The SELECT inside IF NOT EXISTS only tests for
            ' presence, so a table holding two rows under '008' still counts as existing and skips
            ' the insert.
            _SQL += " IF NOT EXISTS(SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '008')" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    " " & vbCrLf & _
                    "		INSERT INTO TB_ETIQUETAS(" & vbCrLf & _
                    "					NRO_ETIQUETA," & vbCrLf & _
                    "					DSC_TAMANHO, " & vbCrLf & _
                    "					DSC_IMPRESSORA," & vbCrLf & _
                    "					DSC_OBSERVACAO," & vbCrLf & _
                    "					FLG_ETIQUETA," & vbCrLf & _
                    "					QTD_ETIQUETAS," & vbCrLf & _
                    "					FLG_BARRA," & vbCrLf & _
                    "					DTA_ULT_ALTERACAO)" & vbCrLf & _
                    "					VALUES(" & vbCrLf & _
                    "					'008'," & vbCrLf & _
                    "					'33MM X 23MM'," & vbCrLf & _
                    "					'IMPRESSORA PPLB'," & vbCrLf & _
                    "					''," & vbCrLf & _
                    "					'2'," & vbCrLf & _
                    "					3," & vbCrLf & _
                    "					'S'," & vbCrLf & _
                    "					GETDATE())" & vbCrLf & _
                    " END " & vbCrLf

            ' Keys '009' and '010' have no block, so this batch never creates them. Key '011'
            ' inserts '50MM X 75MM', 'IMPRESSORA PPLB', '2', 2 and 'S'. Its ELSE branch is the
            ' other upsert in the batch: when '011' already exists, FLG_BARRA is set to 'S'. After
            ' a successful run the row therefore has 'S' whether it was inserted or updated, and
            ' its other columns and date are unchanged by the update.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '011') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    "					 NRO_ETIQUETA, " & vbCrLf & _
                    "					 DSC_TAMANHO, " & vbCrLf & _
                    "					 DSC_IMPRESSORA, " & vbCrLf & _
                    "					 DSC_OBSERVACAO, " & vbCrLf & _
                    "					 FLG_ETIQUETA, " & vbCrLf & _
                    "					 QTD_ETIQUETAS, " & vbCrLf & _
                    "					 FLG_BARRA, " & vbCrLf & _
                    "					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    "					 VALUES( " & vbCrLf & _
                    "					 '011', " & vbCrLf & _
                    "					 '50MM X 75MM', " & vbCrLf & _
                    "					 'IMPRESSORA PPLB', " & vbCrLf & _
                    "					 '', " & vbCrLf & _
                    "					 '2', " & vbCrLf & _
                    "					 2, " & vbCrLf & _
                    "					 'S', " & vbCrLf & _
                    "					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf & _
                    " ELSE " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "        UPDATE TB_ETIQUETAS SET " & vbCrLf & _
                    "           FLG_BARRA = 'S' " & vbCrLf & _
                    "        WHERE " & vbCrLf & _
                    "        NRO_ETIQUETA = '011'" & vbCrLf & _
                    " END " & vbCrLf

            ' Key '012' inserts '100MM X 75MM' on 'IMPRESSORA PPLB' with '2', QTD_ETIQUETAS 2 and
            ' FLG_BARRA 'S'. This block and the others that write "IF NOT EXISTS(" with no space
            ' still parse the same way, because T-SQL does not require whitespace before the
            ' parenthesis.
            _SQL += " IF NOT EXISTS(SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '012')" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    " " & vbCrLf & _
                    "		INSERT INTO TB_ETIQUETAS(" & vbCrLf & _
                    "					NRO_ETIQUETA," & vbCrLf & _
                    "					DSC_TAMANHO, " & vbCrLf & _
                    "					DSC_IMPRESSORA," & vbCrLf & _
                    "					DSC_OBSERVACAO," & vbCrLf & _
                    "					FLG_ETIQUETA," & vbCrLf & _
                    "					QTD_ETIQUETAS," & vbCrLf & _
                    "					FLG_BARRA," & vbCrLf & _
                    "					DTA_ULT_ALTERACAO)" & vbCrLf & _
                    "					VALUES(" & vbCrLf & _
                    "					'012'," & vbCrLf & _
                    "					'100MM X 75MM'," & vbCrLf & _
                    "					'IMPRESSORA PPLB'," & vbCrLf & _
                    "					''," & vbCrLf & _
                    "					'2'," & vbCrLf & _
                    "					2," & vbCrLf & _
                    "					'S'," & vbCrLf & _
                    "					GETDATE())" & vbCrLf & _
                    " END " & vbCrLf

            ' Key '013' has exactly the values of '001': '26MM X 16MM', 'WINDOWS', '', '0', 5,
            ' 'N'. Each of the two keys is guarded on its own, so a database that already holds
            ' '001' but not '013' gains only '013' from these two blocks.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '013') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '013', " & vbCrLf & _
                    " 					 '26MM X 16MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 5, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '014' inserts '26MM X 15MM' on 'WINDOWS' with '0', QTD_ETIQUETAS 5 and FLG_BARRA
            ' 'N'. The size text differs from '001' and '013' ('16MM' there, '15MM' here) and is
            ' stored exactly as written.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '014') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '014', " & vbCrLf & _
                    " 					 '26MM X 15MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 5, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '015' repeats '014' value for value. DTA_ULT_ALTERACAO comes from GETDATE(),
            ' which the server evaluates when the INSERT runs, not when this string is built. So
            ' every row inserted in one run gets the server's clock at that moment, and rows
            ' skipped by the guard keep their old date.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '015') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '015', " & vbCrLf & _
                    " 					 '26MM X 15MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 5, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '016' inserts '89MM X 24MM' on 'WINDOWS' with FLG_ETIQUETA '0', QTD_ETIQUETAS 3
            ' and FLG_BARRA 'N'. DSC_OBSERVACAO is given the empty SQL literal '', so the column
            ' receives an empty string rather than being left out of the INSERT.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '016') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '016', " & vbCrLf & _
                    " 					 '89MM X 24MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 3, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '017' repeats '016'. On the DSC_OBSERVACAO line, the extra concatenation before
            ' vbCrLf adds no characters, so the emitted SQL text is the same as in the
            ' neighbouring blocks.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '017') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '017', " & vbCrLf & _
                    " 					 '89MM X 24MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & "" & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 3, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '018' inserts '44MM X 13MM' on 'WINDOWS' with '0', QTD_ETIQUETAS 4 and FLG_BARRA
            ' 'N'. Keys '030', '031' and '060' later insert the same four values under their own
            ' numbers.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '018') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '018', " & vbCrLf & _
                    " 					 '44MM X 13MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 4, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '019' inserts '33MM X 18MM' on 'IMPRESSORA PPLA' with FLG_ETIQUETA '1',
            ' QTD_ETIQUETAS 3 and FLG_BARRA 'N'. As elsewhere, the closing " END " plus vbCrLf
            ' ends the block on its own line, so the next IF starts on a fresh line of the script.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '019') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "               FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '019', " & vbCrLf & _
                    " 					 '33MM X 18MM', " & vbCrLf & _
                    " 					 'IMPRESSORA PPLA', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '1', " & vbCrLf & _
                    " 					 3, " & vbCrLf & _
                    "               'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '020' inserts '50MM X 39MM' on 'IMPRESSORA PPLB' with '2', QTD_ETIQUETAS 2 and
            ' FLG_BARRA 'N'. Key '021', next, has the same values except FLG_BARRA 'S', and the
            ' two are still guarded separately by key.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '020') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "               FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '020', " & vbCrLf & _
                    " 					 '50MM X 39MM', " & vbCrLf & _
                    " 					 'IMPRESSORA PPLB', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '2', " & vbCrLf & _
                    " 					 2, " & vbCrLf & _
                    "               'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '021' inserts '50MM X 39MM', 'IMPRESSORA PPLB', '2', 2 and FLG_BARRA 'S'. There
            ' is no ELSE here, so unlike '006' and '011', an existing '021' keeps whatever
            ' FLG_BARRA it already has.
            _SQL += " IF NOT EXISTS(SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '021')" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    " " & vbCrLf & _
                    "		INSERT INTO TB_ETIQUETAS(" & vbCrLf & _
                    "					NRO_ETIQUETA," & vbCrLf & _
                    "					DSC_TAMANHO, " & vbCrLf & _
                    "					DSC_IMPRESSORA," & vbCrLf & _
                    "					DSC_OBSERVACAO," & vbCrLf & _
                    "					FLG_ETIQUETA," & vbCrLf & _
                    "					QTD_ETIQUETAS," & vbCrLf & _
                    "					FLG_BARRA," & vbCrLf & _
                    "					DTA_ULT_ALTERACAO)" & vbCrLf & _
                    "					VALUES(" & vbCrLf & _
                    "					'021'," & vbCrLf & _
                    "					'50MM X 39MM'," & vbCrLf & _
                    "					'IMPRESSORA PPLB'," & vbCrLf & _
                    "					''," & vbCrLf & _
                    "					'2'," & vbCrLf & _
                    "					2," & vbCrLf & _
                    "					'S'," & vbCrLf & _
                    "					GETDATE())" & vbCrLf & _
                    " END " & vbCrLf

            ' Keys '022' through '029' have no block, so the seeded numbers jump from '021' to
            ' '030'. Key '030' inserts '44MM X 13MM' on 'WINDOWS' with '0', QTD_ETIQUETAS 4 and
            ' FLG_BARRA 'N', the same values as '018'.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '030') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '030', " & vbCrLf & _
                    " 					 '44MM X 13MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 4, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '031' repeats '030'. The NRO_ETIQUETA literals are three-character, zero-padded
            ' strings, so the guard compares the text '031' and not a number. A new key written
            ' without padding, such as '31', would be checked and inserted as a different value.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '031') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '031', " & vbCrLf & _
                    " 					 '44MM X 13MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 4, " & vbCrLf & _
                    "               'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf


            ' From here the pieces join with a trailing & and no " _". That relies on implicit
            ' line continuation, which VB allows after a binary operator from Visual Basic 10 on;
            ' the text produced is the same. Key '032' inserts '64MM X 28MM' on 'WINDOWS' with
            ' '0', QTD_ETIQUETAS 3 and FLG_BARRA 'N'. The IF here has no leading space, so it
            ' depends on the previous block's trailing vbCrLf to separate it from the earlier END.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '032')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '032',  " & vbCrLf &
                    "                					 '64MM X 28MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 3,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '033' repeats '032'. This statement, like '032', ends with vbCrLf and no & after
            ' it, which is what closes the implicit continuation. Adding an & at the end of the
            ' last piece would pull the next _SQL += line into this expression and fail to
            ' compile.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '033')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '033',  " & vbCrLf &
                    "                					 '64MM X 28MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 3,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '034' is the third row with '64MM X 28MM', 'WINDOWS', '0', 3 and 'N'; '055' is a
            ' fourth. When a key already exists, only the presence check runs, so repeating the
            ' batch costs one lookup per key and changes nothing in these rows.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '034')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '034',  " & vbCrLf &
                    "                					 '64MM X 28MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 3,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '035' inserts '150MM X 61MM' on 'WINDOWS' with FLG_ETIQUETA '0', QTD_ETIQUETAS 1
            ' and FLG_BARRA 'N'. The pieces carry two trailing spaces before vbCrLf; that is only
            ' whitespace in the script.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '035')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '035',  " & vbCrLf &
                    "                					 '150MM X 61MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '036' repeats '035'. The guard and the insert both use the literal '036', so
            ' copying this block to make a new one means changing the key in both places; if only
            ' the INSERT were changed, the check would still test '036'.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '036')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '036',  " & vbCrLf &
                    "                					 '150MM X 61MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '037' is the third '150MM X 61MM' row, with the same 'WINDOWS', '0', 1 and 'N'.
            ' If '037' already exists with other values, this block leaves them as they are,
            ' because it has no ELSE.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '037')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '037',  " & vbCrLf &
                    "                					 '150MM X 61MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '038' inserts '195MM X 82MM' on 'WINDOWS' with '0', QTD_ETIQUETAS 1 and
            ' FLG_BARRA 'N', the first of three rows with those values ('038' to '040').
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '038')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '038',  " & vbCrLf &
                    "                					 '195MM X 82MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '039' repeats '038'. Each block is independent, so if '038' is missing and '039'
            ' exists, only '038' is inserted by these two blocks, and the order of the blocks does
            ' not change that result.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '039')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '039',  " & vbCrLf &
                    "                					 '195MM X 82MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '040' completes the '195MM X 82MM' set with 'WINDOWS', '0', 1 and 'N'. The ' END
            ' ' line closes only the BEGIN of this IF; there is no ELSE, so control falls through
            ' to the next block's IF in both cases.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '040')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '040',  " & vbCrLf &
                    "                					 '195MM X 82MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '041' inserts '42MM X 32MM' on 'WINDOWS' with FLG_ETIQUETA '0', QTD_ETIQUETAS 4
            ' and FLG_BARRA 'N'. The size text uses the same 'NNMM X NNMM' form as most rows and
            ' is stored verbatim in DSC_TAMANHO.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '041')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '041',  " & vbCrLf &
                    "                					 '42MM X 32MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 4,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '042' inserts '30MM X 33MM' on 'WINDOWS' with '0' and FLG_BARRA 'N'. Its
            ' QTD_ETIQUETAS is 6, the only 6 in the batch; the highest value is 7, on keys '049'
            ' and '050'.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '042')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '042',  " & vbCrLf &
                    "                					 '30MM X 33MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 6,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '043' inserts '100MM X 34MM' on 'IMPRESSORA PPLA' with FLG_ETIQUETA '1',
            ' QTD_ETIQUETAS 1 and FLG_BARRA 'N'. Keys '044' to '046' repeat these values, so this
            ' run of four blocks differs only in the key.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '043')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '043',  " & vbCrLf &
                    "                					 '100MM X 34MM',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLA',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '1',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '044' repeats '043'. Its FLG_BARRA and VALUES lines have slightly different
            ' indentation from '043', which does not change the statement the server receives.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '044')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                              FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '044',  " & vbCrLf &
                    "                					 '100MM X 34MM',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLA',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '1',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '045', again '100MM X 34MM', 'IMPRESSORA PPLA', '1', 1 and 'N'. Running the
            ' batch on an empty table inserts this row along with every other block's row, each
            ' with DTA_ULT_ALTERACAO set by GETDATE().
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '045')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                              FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '045',  " & vbCrLf &
                    "                					 '100MM X 34MM',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLA',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '1',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '046' is the last of the four '100MM X 34MM' PPLA rows. A row that already
            ' exists under '046' keeps its stored values even if they differ from these, because
            ' the INSERT body runs only when the key is absent.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '046')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '046',  " & vbCrLf &
                    "                					 '100MM X 34MM',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLA',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '1',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '047' inserts '100MM X 50MM' on 'IMPRESSORA PPLA' with DSC_OBSERVACAO 'F10
            ' RECEITA', FLG_ETIQUETA '1', QTD_ETIQUETAS 1 and FLG_BARRA 'N'. The observation text
            ' is stored exactly as written, and with '003' it is one of only two non-empty
            ' observations in the batch.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '047')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					 NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                              FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '047',  " & vbCrLf &
                    "                					 '100MM X 50MM',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLA',  " & vbCrLf &
                    "                					 'F10 RECEITA',  " & vbCrLf &
                    "                					 '1',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '048' inserts '49MM X 30MM' on 'IMPRESSORA PPLB' with '2', QTD_ETIQUETAS 2 and
            ' FLG_BARRA 'S'. Key '058' later uses the same size with 'IMPRESSORA PPLA' and '1', so
            ' the same size appears under both printer texts.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '048')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					 NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                              FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '048',  " & vbCrLf &
                    "                					 '49MM X 30MM',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLB',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '2',  " & vbCrLf &
                    "                					 2,  " & vbCrLf &
                    "                              'S',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' The blocks switch back to explicit " _" continuation, and the leading space before
            ' IF returns. Key '049' inserts '26MM X 15MM' with DSC_IMPRESSORA 'WINDOWS (7
            ' COLUNAS)', FLG_ETIQUETA '0', QTD_ETIQUETAS 7 and FLG_BARRA 'N'. Even with this
            ' longer printer text, the row still uses '0', as every WINDOWS row does.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '049') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '049', " & vbCrLf & _
                    " 					 '26MM X 15MM', " & vbCrLf & _
                    " 					 'WINDOWS (7 COLUNAS)', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 7, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '050' repeats '049', with 'WINDOWS (7 COLUNAS)' and QTD_ETIQUETAS 7. Only the
            ' indentation inside the FLG_BARRA piece differs from '049'; the SQL it produces is
            ' the same statement.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '050') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '050', " & vbCrLf & _
                    " 					 '26MM X 15MM', " & vbCrLf & _
                    " 					 'WINDOWS (7 COLUNAS)', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 7, " & vbCrLf & _
                    "               'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '051' inserts '33MM X 23MM' on 'IMPRESSORA PPLA' with '1', QTD_ETIQUETAS 3 and
            ' FLG_BARRA 'N'. Key '008' has the same size on 'IMPRESSORA PPLB' with '2' and 'S', so
            ' the size alone does not identify a row; only NRO_ETIQUETA does.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '051') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "    INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    "          NRO_ETIQUETA, " & vbCrLf & _
                    "          DSC_TAMANHO, " & vbCrLf & _
                    "          DSC_IMPRESSORA, " & vbCrLf & _
                    "          DSC_OBSERVACAO, " & vbCrLf & _
                    "          FLG_ETIQUETA, " & vbCrLf & _
                    "          QTD_ETIQUETAS, " & vbCrLf & _
                    "          FLG_BARRA, " & vbCrLf & _
                    "          DTA_ULT_ALTERACAO) " & vbCrLf & _
                    "       VALUES( " & vbCrLf & _
                    "          '051', " & vbCrLf & _
                    "          '33MM X 23MM', " & vbCrLf & _
                    "          'IMPRESSORA PPLA', " & vbCrLf & _
                    "          '', " & vbCrLf & _
                    "          '1', " & vbCrLf & _
                    "          3, " & vbCrLf & _
                    "          'N', " & vbCrLf & _
                    "          GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '052' repeats '051'. Both are checked and inserted separately, so a database
            ' holding neither gains two identical rows except for the key.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '052') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "    INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    "          NRO_ETIQUETA, " & vbCrLf & _
                    "          DSC_TAMANHO, " & vbCrLf & _
                    "          DSC_IMPRESSORA, " & vbCrLf & _
                    "          DSC_OBSERVACAO, " & vbCrLf & _
                    "          FLG_ETIQUETA, " & vbCrLf & _
                    "          QTD_ETIQUETAS, " & vbCrLf & _
                    "          FLG_BARRA, " & vbCrLf & _
                    "          DTA_ULT_ALTERACAO) " & vbCrLf & _
                    "       VALUES( " & vbCrLf & _
                    "          '052', " & vbCrLf & _
                    "          '33MM X 23MM', " & vbCrLf & _
                    "          'IMPRESSORA PPLA', " & vbCrLf & _
                    "          '', " & vbCrLf & _
                    "          '1', " & vbCrLf & _
                    "          3, " & vbCrLf & _
                    "          'N', " & vbCrLf & _
                    "          GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '053' inserts '51MM X 15MM' on 'WINDOWS' with FLG_ETIQUETA '0', QTD_ETIQUETAS 4
            ' and FLG_BARRA 'N'. In this layout the column and value lines use spaces instead of
            ' tabs, which only changes whitespace in the script.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '053') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "    INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    "          NRO_ETIQUETA, " & vbCrLf & _
                    "          DSC_TAMANHO, " & vbCrLf & _
                    "          DSC_IMPRESSORA, " & vbCrLf & _
                    "          DSC_OBSERVACAO, " & vbCrLf & _
                    "          FLG_ETIQUETA, " & vbCrLf & _
                    "          QTD_ETIQUETAS, " & vbCrLf & _
                    "          FLG_BARRA, " & vbCrLf & _
                    "          DTA_ULT_ALTERACAO) " & vbCrLf & _
                    "       VALUES( " & vbCrLf & _
                    "          '053', " & vbCrLf & _
                    "          '51MM X 15MM', " & vbCrLf & _
                    "          'WINDOWS', " & vbCrLf & _
                    "          '', " & vbCrLf & _
                    "          '0', " & vbCrLf & _
                    "          4, " & vbCrLf & _
                    "          'N', " & vbCrLf & _
                    "          GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '054' inserts '26MM X 15MM' on 'WINDOWS' with '0', QTD_ETIQUETAS 5 and FLG_BARRA
            ' 'N', the same values as '014' and '015'. Keys '049' and '050' share the size but use
            ' the '(7 COLUNAS)' printer text and 7.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '054') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "    INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    "          NRO_ETIQUETA, " & vbCrLf & _
                    "          DSC_TAMANHO, " & vbCrLf & _
                    "          DSC_IMPRESSORA, " & vbCrLf & _
                    "          DSC_OBSERVACAO, " & vbCrLf & _
                    "          FLG_ETIQUETA, " & vbCrLf & _
                    "          QTD_ETIQUETAS, " & vbCrLf & _
                    "          FLG_BARRA, " & vbCrLf & _
                    "          DTA_ULT_ALTERACAO) " & vbCrLf & _
                    "       VALUES( " & vbCrLf & _
                    "          '054', " & vbCrLf & _
                    "          '26MM X 15MM', " & vbCrLf & _
                    "          'WINDOWS', " & vbCrLf & _
                    "          '', " & vbCrLf & _
                    "          '0', " & vbCrLf & _
                    "          5, " & vbCrLf & _
                    "          'N', " & vbCrLf & _
                    "          GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Implicit continuation is used again. Key '055' inserts '64MM X 28MM' on 'WINDOWS'
            ' with '0', QTD_ETIQUETAS 3 and FLG_BARRA 'N', the same values as '032' to '034'.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '055')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                                FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '055',  " & vbCrLf &
                    "                					 '64MM X 28MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 3,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf
            ' Key '056' inserts '104mm x 30mm' in lower case on 'IMPRESSORA PPLB' with '2',
            ' QTD_ETIQUETAS 1 and FLG_BARRA 'S'. The text is stored as written, while '003',
            ' '005', '006' and '007' store the upper-case '104MM X 30MM'.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '056')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                              FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '056',  " & vbCrLf &
                    "                					 '104mm x 30mm',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLB',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '2',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'S',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf


            ' Key '057' inserts '33MM X 23MM' on 'IMPRESSORA PPLA' with '1', QTD_ETIQUETAS 3 and
            ' FLG_BARRA 'N', the same values as '051' and '052'. As with '017', the extra
            ' concatenation after the key value adds no text to the SQL.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '057') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    "    INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    "          NRO_ETIQUETA, " & vbCrLf & _
                    "          DSC_TAMANHO, " & vbCrLf & _
                    "          DSC_IMPRESSORA, " & vbCrLf & _
                    "          DSC_OBSERVACAO, " & vbCrLf & _
                    "          FLG_ETIQUETA, " & vbCrLf & _
                    "          QTD_ETIQUETAS, " & vbCrLf & _
                    "          FLG_BARRA, " & vbCrLf & _
                    "          DTA_ULT_ALTERACAO) " & vbCrLf & _
                    "       VALUES( " & vbCrLf & _
                    "          '057', " & "" & vbCrLf & _
                    "          '33MM X 23MM', " & vbCrLf & _
                    "          'IMPRESSORA PPLA', " & vbCrLf & _
                    "          '', " & vbCrLf & _
                    "          '1', " & vbCrLf & _
                    "          3, " & vbCrLf & _
                    "          'N', " & vbCrLf & _
                    "          GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '058' inserts '49MM X 30MM' on 'IMPRESSORA PPLA' with FLG_ETIQUETA '1',
            ' QTD_ETIQUETAS 2 and FLG_BARRA 'S'. It is one of the few PPLA rows with 'S'; '002' is
            ' another.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '058')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					 NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                              FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '058',  " & vbCrLf &
                    "                					 '49MM X 30MM',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLA',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '1',  " & vbCrLf &
                    "                					 2,  " & vbCrLf &
                    "                              'S',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf

            ' Key '059' inserts '103MM x 29MM' with a lower-case x, on 'IMPRESSORA PPLB' with '2',
            ' QTD_ETIQUETAS 1 and FLG_BARRA 'S'. The mixed case is kept as written in DSC_TAMANHO.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '059')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					 NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                              FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '059',  " & vbCrLf &
                    "                					 '103MM x 29MM',  " & vbCrLf &
                    "                					 'IMPRESSORA PPLB',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '2',  " & vbCrLf &
                    "                					 1,  " & vbCrLf &
                    "                              'S',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf

            ' Key '060' is the fourth row with '44MM X 13MM', 'WINDOWS', '0', 4 and 'N', after
            ' '018', '030' and '031'. A run against a table that already has all four leaves them
            ' untouched.
            _SQL += "IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '060')  " & vbCrLf &
                    "                BEGIN  " & vbCrLf &
                    "                		INSERT INTO TB_ETIQUETAS(  " & vbCrLf &
                    "                					 NRO_ETIQUETA,  " & vbCrLf &
                    "                					 DSC_TAMANHO,  " & vbCrLf &
                    "                					 DSC_IMPRESSORA,  " & vbCrLf &
                    "                					 DSC_OBSERVACAO,  " & vbCrLf &
                    "                					 FLG_ETIQUETA,  " & vbCrLf &
                    "                					 QTD_ETIQUETAS,  " & vbCrLf &
                    "                              FLG_BARRA,  " & vbCrLf &
                    "                					 DTA_ULT_ALTERACAO)  " & vbCrLf &
                    "                					 VALUES(  " & vbCrLf &
                    "                					 '060',  " & vbCrLf &
                    "                					 '44MM X 13MM',  " & vbCrLf &
                    "                					 'WINDOWS',  " & vbCrLf &
                    "                					 '',  " & vbCrLf &
                    "                					 '0',  " & vbCrLf &
                    "                					 4,  " & vbCrLf &
                    "                              'N',  " & vbCrLf &
                    "                					 GETDATE())  " & vbCrLf &
                    "                END  " & vbCrLf

            ' Key '061' inserts '55MM X 30MM' on 'WINDOWS' with FLG_ETIQUETA '0', QTD_ETIQUETAS 3
            ' and FLG_BARRA 'N'. This block returns to the explicit " _" style; mixing the two
            ' continuation styles in one method compiles the same way.
            _SQL += " IF NOT EXISTS (SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '061') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_ETIQUETAS( " & vbCrLf & _
                    " 					NRO_ETIQUETA, " & vbCrLf & _
                    " 					 DSC_TAMANHO, " & vbCrLf & _
                    " 					 DSC_IMPRESSORA, " & vbCrLf & _
                    " 					 DSC_OBSERVACAO, " & vbCrLf & _
                    " 					 FLG_ETIQUETA, " & vbCrLf & _
                    " 					 QTD_ETIQUETAS, " & vbCrLf & _
                    "                 FLG_BARRA, " & vbCrLf & _
                    " 					 DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " 					 VALUES( " & vbCrLf & _
                    " 					 '061', " & vbCrLf & _
                    " 					 '55MM X 30MM', " & vbCrLf & _
                    " 					 'WINDOWS', " & vbCrLf & _
                    " 					 '', " & vbCrLf & _
                    " 					 '0', " & vbCrLf & _
                    " 					 3, " & vbCrLf & _
                    "                 'N', " & vbCrLf & _
                    " 					 GETDATE()) " & vbCrLf & _
                    " END " & vbCrLf

            ' Key '062', the last block, inserts '52MM X 30MM' on 'IMPRESSORA PPLB' with '2',
            ' QTD_ETIQUETAS 2 and FLG_BARRA 'S'. A new key appended after it should end with
            ' vbCrLf like this one, so any later addition still starts on its own line.
            _SQL += " IF NOT EXISTS(SELECT NRO_ETIQUETA FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '062')" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    " " & vbCrLf & _
                    "		INSERT INTO TB_ETIQUETAS(" & vbCrLf & _
                    "					NRO_ETIQUETA," & vbCrLf & _
                    "					DSC_TAMANHO, " & vbCrLf & _
                    "					DSC_IMPRESSORA," & vbCrLf & _
                    "					DSC_OBSERVACAO," & vbCrLf & _
                    "					FLG_ETIQUETA," & vbCrLf & _
                    "					QTD_ETIQUETAS," & vbCrLf & _
                    "					FLG_BARRA," & vbCrLf & _
                    "					DTA_ULT_ALTERACAO)" & vbCrLf & _
                    "					VALUES(" & vbCrLf & _
                    "					'062'," & vbCrLf & _
                    "					'52MM X 30MM'," & vbCrLf & _
                    "					'IMPRESSORA PPLB'," & vbCrLf & _
                    "					''," & vbCrLf & _
                    "					'2'," & vbCrLf & _
                    "					2," & vbCrLf & _
                    "					'S'," & vbCrLf & _
                    "					GETDATE())" & vbCrLf & _
                    " END " & vbCrLf

            ' Returns the whole batch of 52 guarded blocks as one string. It is never split into
            ' statements here, so whatever executes it sends all blocks together.
            Return _SQL
        Catch ex As Exception
            ' Any exception while building the text becomes String.Empty. The exception itself is
            ' not passed on, so the caller sees only an empty script and cannot tell which part
            ' failed.
            Return String.Empty

        End Try


    End Function

End Class
