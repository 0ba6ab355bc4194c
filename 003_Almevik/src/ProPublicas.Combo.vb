' Provides shared helpers for four jobs. The first e-mails a list of attachment files after the
' user confirms the recipients, subject and message in a dialog. The second checks whether a user
' may move controlled products and offers a second login for authorization when the current user
' is not allowed. The third fills a ComboBox with display values from one of several lookup
' queries. The fourth builds a 16-character scrambled code from a contract string and two
' cryptographically random blocks drawn by ProximoAleatorio. The mail account comes from the
' shared drEmpresa row, and the lookups run through Conexao.GenericCommand and GenericSql.
Imports System.Data.SqlClient
Imports Auxiliares.Publicas

Partial Public Class ProPublicas

#Region "Constantes"

#End Region

#Region "Variáveis Publicas"

#End Region

#Region "Funções"

    ''' <summary>
    ''' Sends the files in lsArq by e-mail to sEmail or, when that is blank, to the address stored
    ''' for customer sCodCli. It uses the SMTP account, password and port held in drEmpresa. The
    ''' result is False unless a send is attempted, and then it is whatever objAUX.EnviarEmail
    ''' returns.
    ''' </summary>
    Public Shared Function EnvioBoleto(ByVal wTela As IWin32Window, oConexao As Object, lsArq As List(Of String), sCodCli As String, _
                     sAssunto As String, sSsl As String, sSiglaTexto As String, Optional sEmail As String = "") As Object
        Dim dtbRec As New DataTable
        Dim sMsg As New String(String.Empty)
        Dim arDest As New ArrayList
        Dim porta As Integer
        Dim frmEmail As New FormEmail
        Dim fShow As New Auxiliares.FrmShowAlert
        Dim oGeneric As New Conexao.ADOSeven.GenericSql
        Dim oGencmdReceb As New Conexao.GenericCommand

        Try

            ' Preset so that every early exit below returns False.
            EnvioBoleto = False

            ' Preconditions: at least one file, a customer code, and a mail account, password and
            ' SMTP server in the company row. If any is missing, no dialog is shown and the result
            ' stays False.
            If lsArq.Count > 0 AndAlso sCodCli <> String.Empty AndAlso _
               drEmpresa.Item("DSC_EMAIL").ToString <> String.Empty AndAlso _
               drEmpresa.Item("PWD_EMAIL").ToString <> String.Empty AndAlso _
               drEmpresa.Item("SMTP_EMAIL").ToString <> String.Empty Then

                ' With no address supplied, the trimmed NOME_CONTATO of the first row from the
                ' contact query is used as the address. A failed or empty query leaves sEmail
                ' empty, so the method returns False without showing the dialog.
                If sEmail = String.Empty Then
                    oGencmdReceb.Connection = oConexao
                    oGencmdReceb.CommandText = StringConexao.Contato(sCodCli)
                    If oGeneric.GenericReadSql(dtbRec, oGencmdReceb, "Email") AndAlso dtbRec.Rows.Count > 0 Then
                        If dtbRec.Rows(0).Item("NOME_CONTATO").ToString.Trim <> String.Empty Then
                            sEmail = dtbRec.Rows(0).Item("NOME_CONTATO").ToString.Trim
                        End If
                    Else
                        sEmail = String.Empty
                    End If
                End If

                If sEmail <> String.Empty Then

                    frmEmail.EmailTextBox.Text = sEmail
                    frmEmail.AssuntoTextBox.Text = sAssunto

                    ' The template name is relative, so it resolves against the current working
                    ' directory. For example, sSiglaTexto "AB" looks for boletoemail_AB_msg.txt.
                    ' If that file is absent, the message box keeps the form's own text.
                    If System.IO.File.Exists("boletoemail_" & sSiglaTexto & "_msg.txt") Then
                        frmEmail.MsgTextBox.Text = System.IO.File.ReadAllText("boletoemail_" & sSiglaTexto & "_msg.txt")
                    End If

                    ' The dialog result is not read. After the form closes, the address and
                    ' subject are taken back from its boxes, and the send goes ahead only if both
                    ' are still non-empty.
                    frmEmail.ShowDialog(wTela)
                    sEmail = frmEmail.EmailTextBox.Text
                    sAssunto = frmEmail.AssuntoTextBox.Text

                    If sEmail <> String.Empty AndAlso sAssunto <> String.Empty Then

                        If frmEmail.MsgTextBox.Text <> String.Empty Then
                            sMsg = frmEmail.MsgTextBox.Text
                        End If


                        ' A list separated by ";" yields one recipient entry per objSTR.RetString
                        ' piece, up to the objSTR.Occurs count. A single address goes in as one
                        ' entry.
                        If sEmail.IndexOf(";") >= 0 Then
                            objAUX.AjeitaPath(sEmail, ";")
                            Dim x As Integer
                            For x = 0 To objSTR.Occurs(sEmail, ";") - 1 Step 1
                                arDest.Add(objSTR.RetString(sEmail, ";", x + 1))
                            Next
                        Else
                            arDest.Add(sEmail)
                        End If

                        ' The port is taken only when NRO_PORTA is non-empty and passes the
                        ' integer test. Otherwise porta stays 0, and that 0 is what EnviarEmail
                        ' receives.
                        If drEmpresa.Item("NRO_PORTA").ToString <> String.Empty AndAlso objAUX.TestNumeroInt(drEmpresa.Item("NRO_PORTA").ToString) Then
                            porta = drEmpresa.Item("NRO_PORTA").ToString
                        End If

                        If sAssunto <> String.Empty AndAlso sEmail <> String.Empty Then
                            ' The alert is shown modeless and refreshed so it is painted before
                            ' the blocking send call starts.
                            fShow.lblMSG.Text = "Enviando Email"
                            fShow.Show(wTela)
                            fShow.Refresh()
                            ' SSL is requested when sSsl is "S" in either case.
                            EnvioBoleto = objAUX.EnviarEmail(sAssunto, sMsg, arDest, drEmpresa("DSC_EMAIL"), drEmpresa("PWD_EMAIL"), drEmpresa("SMTP_EMAIL"), lsArq, porta, False, sSsl.ToUpper = "S")
                            Auxiliares.Auxiliar.FechaShow(fShow)
                        End If


                    End If
                End If

            End If

        Catch ex As Exception
            ' The exception is rethrown with only the original message, prefixed by the function
            ' name. The original exception is not attached as an inner exception.
            Throw New Exception("EnvioBoleto" & vbNewLine & ex.Message)
        Finally
            ' This closes the alert on the error path as well. On the success path FechaShow has
            ' already run once before this.
            Auxiliares.Auxiliar.FechaShow(fShow)
        End Try

    End Function

    ''' <summary>
    ''' Returns True when sUser may use module iModulo at store sCodLoja. Otherwise, after the user
    ''' confirms, another user can log in, and if that login has the permission, sUser is replaced
    ''' with that user's identity.
    ''' </summary>
    Public Shared Function Farmaceutico(iModulo As Integer, sCodLoja As String, ByRef sUser As String, sOperacao As String, oConexao As Object) As Boolean
        Dim sOper As New String(String.Empty)
        Dim flogAces As New Conexao.FormLogSql
        Try
            Farmaceutico = False
            ' An authorized current user returns True at once, with no prompt.
            If Not Conexao.Permissao.Autoriza_Modulo_Funcao(iModulo, sUser, sCodLoja, oConexao) Then

                ' An sOperacao of "S" in any case reads as an exit ("Saída"). Every other value,
                ' including empty, reads as an entry ("Entrada").
                If sOperacao.ToUpper = "S" Then sOper = "Saída" Else sOper = "Entrada"


                If MessageBox.Show(sOper & " de Produtos Controlados, Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    flogAces = New Conexao.FormLogSql
                    flogAces._iModulo = iModulo
                    flogAces._sCodLoja = sCodLoja
                    ' The login form runs modally, and its public fields are read only after it
                    ' closes.
                    flogAces.ShowDialog()

                    ' The check continues only when the login was not left through _bF9, access
                    ' was granted and a user name was typed. Otherwise the result stays False with
                    ' no message.
                    If Not flogAces._bF9 AndAlso flogAces._bAcesso AndAlso flogAces.UsuarioTextBox.Text <> String.Empty Then

                        If Not Conexao.Permissao.Autoriza_Modulo_Funcao(iModulo, flogAces.UsuarioTextBox.Text, sCodLoja, oConexao) Then
                            MessageBox.Show(sOper & " de Produtos Controlados Não Permitida," & vbNewLine & "Solicite Autorização do Farmacêutico Responsável !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Else
                            ' Because sUser is ByRef, the caller receives the authorizing user as
                            ' "code-description". For example, code 12 with description FARM gives
                            ' "12-FARM".
                            sUser = flogAces._drUsuario.Item("COD_USUARIO_SISTEMA") & "-" & flogAces._drUsuario.Item("DSC_USUARIO_SISTEMA")
                            Farmaceutico = True
                        End If

                    End If

                End If

            Else
                Farmaceutico = True
            End If
        Catch ex As Exception
            ' Any exception is swallowed and reported as False, so callers cannot tell an error
            ' from a refusal.
            Farmaceutico = False
        End Try
    End Function


    '*********************************************************************************
    'Função....: FillCombo
    'Tipo......: Sub
    'Parâmetros: tipoString - String
    '            objComboBox - Objeto (ComboBox)
    'Finalidade: Preencher um combobox com a descricao da string passada
    '*********************************************************************************
    Public Shared Sub FillCombo(ByRef objComboBox As ComboBox, tipoString As String, _
                                      Optional ByVal bUf As Boolean = False, Optional sTpFab As String = "", _
                                      Optional ByVal oCOnexao As Object = Nothing)


        '*********************************************************************************
        '* Declaração  de Variáveis
        '*********************************************************************************
        Dim dtbCombo As New DataTable
        ' sTabela becomes the DataTable name passed to GenericReadSql. sCampoDesc is the column
        ' whose values become the combo items.
        Dim sTabela As String
        Dim sCampoDesc As String
        Dim irow As Integer = 0
        Dim oSQLGenComm As New Conexao.GenericCommand
        Dim oSQLGeneric As New Conexao.ADOSeven.GenericSql

        '*********************************************************************************
        '* Inicio do codigo
        '*********************************************************************************
        Try
            sTabela = ""
            sCampoDesc = ""

            '*********************************************************************************
            'Zera o combo, para que possa ser feito o preenchimento
            '*********************************************************************************
            objComboBox.Items.Clear()

            '*********************************************************************************
            'Passagem da conexao por parametro
            '*********************************************************************************
            Try
                ' This access is late-bound. When oCOnexao is Nothing or has no state member, it
                ' throws, and the Catch falls back to the shared GenericConnection. A closed
                ' connection also falls back.
                If oCOnexao.state <> ConnectionState.Closed Then
                    oSQLGenComm.Connection = oCOnexao
                Else
                    oSQLGenComm.Connection = Conexao.GenericCommand.GenericConnection
                End If
            Catch ex As Exception
                oSQLGenComm.Connection = Conexao.GenericCommand.GenericConnection
            End Try


            '*********************************************************************************
            'Verifica qual é o tipo de tabela para a definicao dos campos
            '*********************************************************************************
            Select Case UCase(tipoString)
                ' Each case sets the table name, the display column and the SQL text. A tipoString
                ' matching no case leaves sTabela and sCampoDesc empty and sets no command text.
                Case "ATRIBUTO1"
                    sTabela = "ATRIBUTO1"
                    sCampoDesc = "DSC_ATRIBUTO_1"
                    oSQLGenComm.CommandText = "SELECT COD_ATRIBUTO_1,DSC_ATRIBUTO_1 FROM TB_ATRIBUTO_1 ORDER BY DSC_ATRIBUTO_1"
                Case "ATRIBUTO2"
                    sTabela = "ATRIBUTO2"
                    sCampoDesc = "DSC_ATRIBUTO_2"
                    oSQLGenComm.CommandText = "SELECT COD_ATRIBUTO_2,DSC_ATRIBUTO_2 FROM TB_ATRIBUTO_2 ORDER BY DSC_ATRIBUTO_2"
                Case "CLASSIFICACAO"
                    sTabela = "CLASSIFICACAO"
                    sCampoDesc = "DSC_CLASSIFICACAO"
                    oSQLGenComm.CommandText = "SELECT COD_CLASSIFICACAO,DSC_CLASSIFICACAO FROM TB_CLASSIFICACAO ORDER BY DSC_CLASSIFICACAO"
                ' For COFIS and PIS, the list shows the code column rather than the percentage.
                Case "COFIS"
                    sTabela = "COFIS"
                    sCampoDesc = "COD_COFIS"
                    oSQLGenComm.CommandText = "SELECT COD_COFIS,PER_COFIS FROM TB_COFIS ORDER BY COD_COFIS"
                ' The ABC curve lists come from the distinct values stored on product stock rows,
                ' not from a lookup table.
                Case "CURVAQ"
                    sTabela = "CURVAQ"
                    sCampoDesc = "CURVA_ABCQ"
                    oSQLGenComm.CommandText = "SELECT DISTINCT(CURVA_ABCQ) FROM TB_PRODUTO_ESTOQUE ORDER BY CURVA_ABCQ"
                Case "CURVAV"
                    sTabela = "CURVAV"
                    sCampoDesc = "CURVA_ABCV"
                    oSQLGenComm.CommandText = "SELECT DISTINCT(CURVA_ABCV) FROM TB_PRODUTO_ESTOQUE ORDER BY CURVA_ABCV"
                Case "ENDERECO"
                    sTabela = "ENDERECO"
                    sCampoDesc = "DSC_ENDERECO_PRODUTO"
                    oSQLGenComm.CommandText = "SELECT COD_ENDERECO_PRODUTO,DSC_ENDERECO_PRODUTO FROM TB_ENDERECO_PRODUTO ORDER BY DSC_ENDERECO_PRODUTO"
                Case "ENTREGADOR"
                    sTabela = "ENTREGADOR"
                    sCampoDesc = "DSC_USUARIO_SISTEMA"
                    oSQLGenComm.CommandText = " SELECT  COD_USUARIO_SISTEMA," & vbNewLine & _
                            " DSC_USUARIO_SISTEMA " & vbNewLine & _
                            " FROM TB_USUARIO_SISTEMA  WHERE " & vbNewLine & _
                            " ISNULL(FLG_ENTREGADOR,'') = 'S' " & vbNewLine & _
                            " ORDER BY DSC_USUARIO_SISTEMA"
                Case "GRUPO"
                    sTabela = "GRUPO"
                    sCampoDesc = "DSC_GRUPO_PRODUTO"
                    oSQLGenComm.CommandText = "SELECT COD_GRUPO_PRODUTO,DSC_GRUPO_PRODUTO FROM TB_GRUPO_PRODUTO ORDER BY DSC_GRUPO_PRODUTO"
                Case "LINHA"
                    sTabela = "LINHA"
                    sCampoDesc = "DSC_LINHA_PRODUTO"
                    oSQLGenComm.CommandText = "SELECT COD_LINHA_PRODUTO,DSC_LINHA_PRODUTO FROM TB_LINHA_PRODUTO ORDER BY DSC_LINHA_PRODUTO"
                Case "LOJA"
                    sTabela = "LOJA"
                    sCampoDesc = "DSC_LOJA"
                    oSQLGenComm.CommandText = "SELECT COD_LOJA,DSC_LOJA FROM TB_EMPRESAS ORDER BY DSC_LOJA"
                Case "MEDIDA"
                    sTabela = "MEDIDA"
                    sCampoDesc = "DSC_UNIDADE_MEDIDA"
                    ' Because this uses SELECT *, the returned columns are whatever the table
                    ' holds, and only DSC_UNIDADE_MEDIDA is displayed.
                    oSQLGenComm.CommandText = "SELECT * FROM TB_UNIDADE_MEDIDA ORDER BY DSC_UNIDADE_MEDIDA"
                Case "MVA"
                    sTabela = "MVA"
                    sCampoDesc = "DSC_MVA"
                    ' Single quotes in sCodLoja are doubled before it is embedded in the SQL. For
                    ' example, O'K becomes O''K.
                    oSQLGenComm.CommandText = "SELECT COD_MVA,DSC_MVA FROM TB_MVA WHERE COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' ORDER BY DSC_MVA"
                Case "OCORRENCIA"
                    sTabela = "OCORRENCIA_ESTOQUE"
                    sCampoDesc = "DSC_OCORRENCIA_ESTOQUE"
                    oSQLGenComm.CommandText = "SELECT * FROM TB_OCORRENCIA_ESTOQUE ORDER BY DSC_OCORRENCIA_ESTOQUE"
                Case "ORIGEM"
                    sTabela = "ORIGEM"
                    sCampoDesc = "DSC_ORIGEM"
                    oSQLGenComm.CommandText = "SELECT * FROM TB_ORIGEM ORDER BY DSC_ORIGEM"
                Case "PIS"
                    sTabela = "PIS"
                    sCampoDesc = "COD_PIS"
                    oSQLGenComm.CommandText = "SELECT COD_PIS,PER_PIS FROM TB_PIS ORDER BY COD_PIS"
                Case "SITUACAO"
                    sTabela = "SITUACAO"
                    sCampoDesc = "DSC_SITUACAO"
                    oSQLGenComm.CommandText = "SELECT COD_SITUACAO,DSC_SITUACAO FROM TB_SITUACAO ORDER BY DSC_SITUACAO"
                Case "TIPO"
                    sTabela = "TIPO"
                    sCampoDesc = "DSC_TIPO_PRODUTO"
                    oSQLGenComm.CommandText = "SELECT COD_TIPO_PRODUTO,DSC_TIPO_PRODUTO FROM TB_TIPO_PRODUTO ORDER BY DSC_TIPO_PRODUTO"
                Case "TIPO_FABRICANTE"
                    sTabela = "TIPO"
                    sCampoDesc = "DSC_TIPO_FABRICANTE"
                    oSQLGenComm.CommandText = "SELECT COD_TIPO_FABRICANTE,DSC_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE "
                    ' For sTpFab, "O" keeps codes O and C, and "A" keeps only A. Any other
                    ' non-empty value, such as "X", keeps everything except O and C. An empty
                    ' value adds no WHERE clause.
                    If sTpFab <> String.Empty Then
                        If sTpFab = "O" Then
                            oSQLGenComm.CommandText &= " WHERE COD_TIPO_FABRICANTE IN ('O','C') "
                        ElseIf sTpFab = "A" Then
                            oSQLGenComm.CommandText &= " WHERE COD_TIPO_FABRICANTE IN ('A') "
                        Else
                            oSQLGenComm.CommandText &= " WHERE COD_TIPO_FABRICANTE NOT IN ('O','C') "
                        End If
                    End If
                    oSQLGenComm.CommandText &= " ORDER BY DSC_TIPO_FABRICANTE"
                Case "TRIBUTACAO"
                    sTabela = "TRIBUTACAO"
                    sCampoDesc = "DSC_TRIBUTACAO"
                    oSQLGenComm.CommandText = "SELECT COD_TRIBUTACAO,DSC_TRIBUTACAO FROM TB_TRIBUTACAO ORDER BY DSC_TRIBUTACAO"
                Case "UNIDADE"
                    sTabela = "UNIDADE"
                    sCampoDesc = "DSC_UNIDADE"
                    oSQLGenComm.CommandText = "SELECT COD_UNIDADE,DSC_UNIDADE FROM TB_UNIDADE ORDER BY DSC_UNIDADE"
                Case "UF"
                    sTabela = "UF"
                    ' When bUf is True, the UF column is shown; otherwise DSC_UF is shown. The
                    ' rows are ordered by DSC_UF either way.
                    If bUf Then
                        sCampoDesc = "UF"
                    Else
                        sCampoDesc = "DSC_UF"
                    End If
                    oSQLGenComm.CommandText = "Select * from tb_uf ORDER BY DSC_UF"
            End Select

            '*********************************************************************************
            'criando a tabela com os dados
            '*********************************************************************************
            If oSQLGeneric.GenericReadSql(dtbCombo, oSQLGenComm, sTabela) Then

                ' Only the display value is added, and codes are not kept in the items. Callers
                ' therefore have to map a selection back by its text.
                For irow = 0 To dtbCombo.Rows.Count - 1

                    '*********************************************************************************
                    'carregando o objCombo
                    '*********************************************************************************
                    objComboBox.Items.Add(dtbCombo.Rows(irow).Item(sCampoDesc))

                Next

                ' A blank item is appended last for every type except TRIBUTACAO, UNIDADE, TIPO
                ' and TIPO_FABRICANTE, so those four lists offer no empty choice. A failed read,
                ' handled in the Else, leaves only the blank item.
                If tipoString.ToUpper <> "TRIBUTACAO" AndAlso tipoString.ToUpper <> "UNIDADE" AndAlso tipoString.ToUpper <> "TIPO" AndAlso tipoString.ToUpper <> "TIPO_FABRICANTE" Then
                    '*********************************************************************************
                    'adiciona uma string vazia no objCombo, para ficar disponível para o usuário
                    '*********************************************************************************
                    objComboBox.Items.Add("")
                End If
            Else
                '*********************************************************************************
                'adiciona uma string vazia no objCombo, para ficar disponível para o usuário
                '*********************************************************************************
                objComboBox.Items.Add("")
            End If

        Catch ex As Exception
            ' Any failure is rethrown with the message prefixed by "FillCombo - ".
            Throw New Exception("FillCombo - " & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Builds Codigo from a random block, the padded contract and a second random block. It then
    ''' returns its 16 characters in a fixed shuffled order.
    ''' </summary>
    Public Shared Function GeraCodigo(ByVal sContrato As String) As String
        Dim Codigo As String = New String(String.Empty)
        Dim sRetorno As String = New String(String.Empty)
        Dim sRandicCod As String = New String(String.Empty)


        Try
            GeraCodigo = objSTR.PadL("0", 16, "0")
            sContrato = objSTR.PadR(sContrato, 6, "0")
            ' ProximoAleatorio never returns its upper bound, so this block draws from 5001 to
            ' 9998 and always has four digits. The second block draws from 0 to 4999 and may have
            ' one to four digits before padding.
            Dim sRandicCod0 As String = objSTR.PadR(ProximoAleatorio(5001, 9999), 5, "0")
            sRandicCod = objSTR.PadR(ProximoAleatorio(0, 5000), 5, "0")

            ' When the blocks come out 5, 6 and 5 characters long, positions 0 to 4 hold the first
            ' random block, 5 to 10 the contract, and 11 to 15 the second block.
            Codigo = sRandicCod0 & sContrato & sRandicCod

            ' The output takes positions 8, 10, 14, 15, 0, 1, 2, 6, 12, 3, 11, 4, 5, 7, 13, 9 in
            ' that order. For example, Codigo "7421012300037000" becomes "0000742271301300". A
            ' Codigo shorter than 16 characters makes Substring throw, and the exception surfaces
            ' as "GeraCodigo - ...".
            GeraCodigo = Codigo.Substring(8, 1) & Codigo.Substring(10, 1) & _
                            Codigo.Substring(14, 1) & Codigo.Substring(15, 1) & _
                            Codigo.Substring(0, 1) & Codigo.Substring(1, 1) & _
                            Codigo.Substring(2, 1) & Codigo.Substring(6, 1) & _
                            Codigo.Substring(12, 1) & Codigo.Substring(3, 1) & _
                            Codigo.Substring(11, 1) & Codigo.Substring(4, 1) & _
                            Codigo.Substring(5, 1) & Codigo.Substring(7, 1) & _
                            Codigo.Substring(13, 1) & Codigo.Substring(9, 1)

        Catch ex As Exception
            Throw New Exception("GeraCodigo - " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns a uniformly distributed integer from iMin up to iMax - 1, drawn from the
    ''' cryptographic random generator.
    ''' </summary>
    Private Shared Function ProximoAleatorio(iMin As Integer, iMax As Integer) As Integer
        Dim bBuf(3) As Byte
        ' If iMax equals iMin, the range is 0 and the Mod operations below throw
        ' DivideByZeroException. If iMax is less than iMin, CUInt overflows.
        Dim uFaixa As UInteger = CUInt(iMax - iMin)
        ' uLimite is the largest multiple of uFaixa not above UInteger.MaxValue, and draws at or
        ' above it are rejected so every residue is equally likely. For a range of 5000, MaxValue
        ' Mod 5000 is 2295, giving uLimite 4294965000 = 858993 × 5000.
        Dim uLimite As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod uFaixa)
        Dim uValor As UInteger
        Using oRng As New System.Security.Cryptography.RNGCryptoServiceProvider
            Do
                ' Each draw fills all four bytes, and BitConverter reads them as one UInt32.
                oRng.GetBytes(bBuf)
                uValor = BitConverter.ToUInt32(bBuf, 0)
            Loop While uValor >= uLimite
        End Using
        ' The accepted draw is reduced into the range and shifted by iMin. For example, with iMin
        ' 5001 and uFaixa 4998, a remainder of 0 gives 5001 and a remainder of 4997 gives 9998.
        Return iMin + CInt(uValor Mod uFaixa)
    End Function

#End Region

End Class
