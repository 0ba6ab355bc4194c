' Reads and updates cash-register DBF tables through ADOSeven.DBF and returns their records as
' DataTables. Each method opens a table into an integer handle, where -1 means not open. It then
' positions with RFirst and an index or Find, walks records with EOF and RNext, and closes the
' handle in Finally. The Busca methods compare their date argument with
' drEmpresa("DTA_FATURAMENTO") to pick either the current day's files or archive files named from
' the store code and a converted date. Errors are rethrown as new exceptions whose message carries
' a routine tag.
Imports System.IO
Imports Conexao
Imports Auxiliares.Publicas
Partial Public Class ClassCaixa
    ''' <summary>
    ''' Shared date helper used by every call for SToD, DToS and ConvData conversions.
    ''' </summary>
    Private Shared _oData As New Auxiliares.Data
    ''' <summary>
    ''' Starts empty. Whatever a caller stores here is what ADOSeven.DBF.Iniciar receives before
    ''' each temporary open.
    ''' </summary>
    Public Shared _sPath As String = String.Empty
    ''' <summary>
    ''' Writes sDtPrev into dt_prev of the prdenc record for a product and client pair. It tries
    ''' status prefixes "A", "E" and blank, in that order, and edits only the first match. It
    ''' returns True only when a record was found and posted. If the table cannot be opened it
    ''' returns False without throwing.
    ''' </summary>
    Public Shared Function UpdateForecastDate(ByVal sCodProd As String, ByVal sCodCli As String, ByVal sDtPrev As String) As Boolean
        'Abre Arquivo prdenc.dbf (Clientes Encomenda)
        'cd_prd	C	13
        'cd_cli	C	6
        'dt_prev	D	8
        Dim _iPRE As Integer
        Dim _iMaxProd As Integer
        Dim _iMaxCliente As Integer
        Dim _bRetorno As Boolean
        Dim _bFound As Boolean
        Try
            _bRetorno = False
            ' Starting at -1 lets the Finally block tell whether a handle was ever obtained.
            _iPRE = -1
            ' Used reuses an already-open "pre" handle, and the file is opened only when none
            ' exists. The Finally block closes the handle in both cases.
            If Not ADOSeven.DBF.Used("pre", _iPRE) Then
                ADOSeven.DBF.SvAbreArq(_iPRE, "pre", sPathDBFE & "prdenc.dbf", sPathDBF, False, False, False)
            End If
            ' If opening failed the handle stays negative, so nothing is searched and False is
            ' returned.
            If _iPRE >= 0 Then
                Call ADOSeven.DBF.RFirst(_iPRE)
                ' The seeks below build keys as a one-character status followed by left-padded
                ' product and client codes. They depend on this index matching that layout.
                Call ADOSeven.DBF.Index(_iPRE, "pre1")
                ' Widths come from the table itself, so the padding always equals the field sizes.
                ' With the widths in the header comment, product "123" becomes ten spaces plus
                ' "123".
                _iMaxProd = ADOSeven.DBF.LengthCampo(_iPRE, "cd_prd")
                _iMaxCliente = ADOSeven.DBF.LengthCampo(_iPRE, "cd_cli")

                'Busca por A - Separado Cliente - Produto Encomendado
                _bFound = ADOSeven.DBF.Find(_iPRE, "A" & objSTR.PadL(sCodProd, _iMaxProd, " "c) & objSTR.PadL(sCodCli, _iMaxCliente, " "c), True, False)
                ' An "A" record wins over "E", and "E" wins over blank, because each later seek
                ' runs only when the earlier ones failed.
                If Not _bFound Then
                    '|| Busca por E - Em Aberto Cliente - Produto Encomendado
                    _bFound = ADOSeven.DBF.Find(_iPRE, "E" & objSTR.PadL(sCodProd, _iMaxProd, " "c) & objSTR.PadL(sCodCli, _iMaxCliente, " "c), True, False)
                End If
                If Not _bFound Then
                    '|| Busca por " " - Vazio Cliente - Produto Encomendado / Devolvido
                    _bFound = ADOSeven.DBF.Find(_iPRE, " " & objSTR.PadL(sCodProd, _iMaxProd, " "c) & objSTR.PadL(sCodCli, _iMaxCliente, " "c), True, False)
                End If
                ' Edit, ReplaceAsString and Post must run in this order for the new date to be
                ' written to the record.
                If _bFound Then
                    Call ADOSeven.DBF.Edit(_iPRE)
                    Call ADOSeven.DBF.ReplaceAsString(_iPRE, "dt_prev", sDtPrev)
                    Call ADOSeven.DBF.Post(_iPRE)
                    _bRetorno = True
                End If
            End If
        Catch ex As Exception
            ' Only the message text is kept. The original exception is not attached as
            ' InnerException.
            Throw New Exception(ex.Message & " - BuscaPrdenc")
        Finally
            If _iPRE >= 0 Then ADOSeven.DBF.CloseDBF(_iPRE)
        End Try

        Return _bRetorno
    End Function
    ''' <summary>
    ''' Collects payment records from a cxc table for one sale number and operation type into a
    ''' DataTable built by Cxc. The date chooses the file. Sale date equal to the billing date uses
    ''' the register's own CXC file; any other date uses the store's archive file. bCrediario,
    ''' dValor and sStamp decide which records of that sale are kept.
    ''' </summary>
    Public Shared Function BuscaCxc(ByVal sDtVenda As String, ByVal sNroVda As String, ByVal sTpOpcx As String, ByVal sCaixa As String, ByVal dValor As Decimal _
                                    , ByVal bCrediario As Boolean, ByVal sStamp As String) As DataTable

        Dim _dtRetorno As New DataTable
        Dim _bOmite As Boolean = False
        Dim _bDataAtual As Boolean
        Dim _iCxc As Integer
        Dim _dVlrRec As Decimal
        Dim _sPathFile As String = String.Empty
        Dim _iMaxTpOpcx As Integer
        Dim _iMaxNrVda As Integer
        Try
            ' Cxc creates the columns; the Rows.Add call below must supply values in the same
            ' order.
            Call Cxc(_dtRetorno)
            Call VerificaPath()
            _iCxc = -1
            ' Nothing assigned to a Decimal is 0D, so a record with an empty VL_DOC compares as
            ' zero until a value is read.
            _dVlrRec = Nothing
            _bOmite = False
            _bDataAtual = False

            'Compara Data 
            If _oData.SToD(sDtVenda) = drEmpresa("DTA_FATURAMENTO") Then
                'Comparação Do Caixa Se Loja 0 - Traz 2 Tabelas Na Mesma Pasta, 'cxcD.dbf Loja 00 - Filiais 'CXCE CodLoja'.dat

                _sPathFile = "CXC" & sCaixa.Trim & ".DBF"
                ' Current-day file: for example, caixa " 01 " gives sPathDBF & "CXC01.DBF".
                _sPathFile = sPathDBF & _sPathFile
                _bDataAtual = True

            Else
                ' Archive file: "CXCE" plus the untrimmed COD_LOJA, then a dot and the ConvData
                ' form of the sale date as the extension.
                _sPathFile = "CXCE" & drEmpresa("COD_LOJA") & "."
                _sPathFile &= _oData.ConvData(sDtVenda, "T"c)
                _sPathFile = sPathDBF & _sPathFile
                ' Removes a .CDX with the archive's base name before the open below, so AbreTMP
                ' does not find that index file on disk.
                If File.Exists(sPathDBF & System.IO.Path.GetFileNameWithoutExtension(_sPathFile) & ".CDX") Then
                    File.Delete(sPathDBF & System.IO.Path.GetFileNameWithoutExtension(_sPathFile) & ".CDX")
                End If


            End If

            ADOSeven.DBF.Iniciar(_sPath)
            ' The index expressions passed here include "Nr_vda+Tp_opcx", which is the order the
            ' Find below relies on. A failed open or a negative handle leads to the "could not
            ' open" exception.
            If ADOSeven.DBF.AbreTMP(_iCxc, "Cxc", _sPathFile, sPathDBF, "St_reg+Tp_opcx+Nr_fone;Nr_vda+Tp_opcx;", "Cxc", "", False, True, False, True) AndAlso _iCxc >= 0 Then
                'Tamanho Do Campos Para PadL
                _iMaxTpOpcx = ADOSeven.DBF.LengthCampo(_iCxc, "tp_opcx")
                _iMaxNrVda = ADOSeven.DBF.LengthCampo(_iCxc, "nr_vda")

                'Ordena Por DT + Número Venda + Caixa
                ADOSeven.DBF.Index(_iCxc, "cxc2")
                ' RFirst runs before Find so the seek starts from a defined position.
                Call ADOSeven.DBF.RFirst(_iCxc)
                ' The key is the sale number left-padded to the nr_vda width, followed by the
                ' operation type padded to the tp_opcx width. With widths 8 and 1, "552" and "V"
                ' give five spaces plus "552V". Not finding the key throws instead of returning an
                ' empty table.
                If ADOSeven.DBF.Find(_iCxc, objSTR.PadL(sNroVda, _iMaxNrVda, " "c) & objSTR.PadL(sTpOpcx, _iMaxTpOpcx, " "c), True, False) Then
                    ' After the seek, records are read in index order until the sale number
                    ' changes or the table ends.
                    While Not ADOSeven.DBF.EOF(_iCxc)
                        ' VL_DOC is read before the sale check below. An empty field keeps the
                        ' value parsed from the previous record.
                        If ADOSeven.DBF.FieldAsString(_iCxc, "VL_DOC").ToString <> String.Empty Then
                            _dVlrRec = Convert.ToDecimal(ADOSeven.DBF.FieldAsString(_iCxc, "VL_DOC").ToString)
                        End If
                        ' The first record with a different trimmed nr_vda ends the scan, since
                        ' the index keeps one sale's records together.
                        If sNroVda.Trim <> ADOSeven.DBF.FieldAsString(_iCxc, "nr_vda").ToString.Trim Then
                            Exit While
                        End If

                        ' On the current day every operator's record passes. For archive dates
                        ' only records whose trimmed cd_user equals sCaixa pass, and sCaixa itself
                        ' is compared untrimmed.
                        If (Not _bDataAtual AndAlso sCaixa = ADOSeven.DBF.FieldAsString(_iCxc, "cd_user").ToString.Trim) OrElse _bDataAtual Then 'USA SOMENTE QUANDO PEGAR O DIA ANTERIOR
                            ' A non-empty sStamp keeps only records with that hr_stamp. RNext is
                            ' needed before Continue because Continue skips the RNext at the end
                            ' of the loop, which would otherwise re-read the same record forever.
                            If sStamp <> String.Empty AndAlso sStamp.Trim() <> ADOSeven.DBF.FieldAsString(_iCxc, "hr_stamp").ToString.Trim Then
                                ADOSeven.DBF.RNext(_iCxc)
                                Continue While
                            ElseIf Not bCrediario AndAlso _dVlrRec = dValor Then
                                _bOmite = True
                            ElseIf bCrediario Then
                                _bOmite = True
                            Else
                                _bOmite = False
                            End If

                            If _bOmite Then
                                ' The 34 values follow the column order created by Cxc and are
                                ' added as raw strings.
                                _dtRetorno.Rows.Add(
                                    ADOSeven.DBF.FieldAsString(_iCxc, "cd_bco"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "cd_fin"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "cd_trn"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "cd_parc"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "id_trans"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "cd_user"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "dt_apre"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "dt_venc"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_aut"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_cgcpf"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_doc"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_doc2"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_fone"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_vda"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "qt_parc"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "st_reg"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "tp_doc"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "tp_opcx"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "vl_doc"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "hr_stamp"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "dt_aux"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_tr2"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_doc3"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "cd_moe"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "id_comm"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_agen"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_bco"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "tx_serv"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "tp_car"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "id_conex"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "tipo_oper"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_ctrl"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "nr_ddd"),
                                    ADOSeven.DBF.FieldAsString(_iCxc, "praca"))
                            End If

                        End If 'CAIXA

                        ADOSeven.DBF.RNext(_iCxc)
                    End While
                Else
                    ' Thrown inside the Try, so the outer Catch wraps it again under the "Erro
                    ' BuscaCxc" prefix.
                    Throw New Exception("BuscaCxc" & vbNewLine & "Não Foi Possível Encontrar Dados de Pagamento " & sNroVda & " Data " & sDtVenda & " .")
                End If
            Else
                Throw New Exception("BuscaCxc" & vbNewLine & "Não Foi Possível Abrir o Arquivo " & _sPathFile & ".")
            End If

        Catch ex As Exception
            Throw New Exception("Erro BuscaCxc" & vbNewLine & ex.Message)
        Finally
            ' Closes the handle opened by AbreTMP whether the scan finished, broke out or threw.
            If _iCxc >= 0 Then ADOSeven.DBF.CloseDBF(_iCxc)
        End Try

        Return _dtRetorno
    End Function
    ''' <summary>
    ''' Collects cash-movement records from CXM tables into a DataTable built by Cxm. For the
    ''' billing date it reads every per-operator CXM*.DBF in sPathDBFE, and for other dates one
    ''' archive file. It may filter by a sale number stored in web.cfg, and it deletes that stored
    ''' number when it matches nothing. The sNumeroVenda argument is replaced in each branch before
    ''' any file is read.
    ''' </summary>
    Public Shared Function BuscaCxm(ByVal sDtVda As String, ByVal sNumeroVenda As String) As DataTable
        'Abre Arquivo /DBF/CXM.DBF (Movimento Caixa)
        'add_pdv 	L	1
        'praca	C	2
        'cd_loja	C	7
        'st_reg	C	1
        'cd_user	C	20
        'nr_vda	C	20
        'tp_mvcx	C	1
        'tp_opcx	C	1
        'vl_mvcx	N	15,2
        'dt_mvcx	D	8
        'hr_mvcx	C	6
        'cd_cli	C	6
        'cd_depn C	1
        'vl_troco	N	15,2
        'hr_stamp	C	6

        Dim _iCxm As Integer = -1
        Dim _bAbreCxm As Boolean = False
        Dim _bEncontraDtVda As Boolean = False
        Dim _bEncontrou As Boolean = False
        Dim _bDataAtual As Boolean = False
        Dim _Data As New Auxiliares.Data
        Dim _aCxm() As String
        Dim _sUsuario As String = String.Empty
        Dim _sDTP As String = String.Empty
        Dim _dtRetorno As New DataTable
        Dim _dDiferenca As Decimal = Nothing

        Try

            _dtRetorno = New DataTable
            _bDataAtual = False
            _bAbreCxm = False
            _bEncontraDtVda = False
            _sDTP = String.Empty

            ' Loads the Vda/Data entry of web.cfg in the current directory into _sDTP. Its first
            ' eight characters are later compared with DToS dates.
            Call objINI.VarInis("Vda", "Data", _sDTP, CurDir() & "\web.cfg", "R")
            If Not VerificaPath() Then Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaCxm")
            If drEmpresa Is Nothing Then Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaCxm")
            'Comparação Do Caixa Se Loja 0 - Traz 2 Tabelas Na Mesma Pasta, 'cxcD.dbf Loja 00 - Filiais 'CXCE CodLoja'.dat, 'Traz tanto cxc00.dbf quando cxc01.dat

            _bDataAtual = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) = sDtVda
            ' The current day lists every CXM*.DBF file in the folder. Another date builds one
            ' path, "CXME" plus the trimmed store code, a dot and the converted date.
            If _bDataAtual Then
                'Filial Hoje ou DataAtualLoja

                _aCxm = Directory.GetFiles(sPathDBFE, "CXM*.DBF")
            Else

                ReDim _aCxm(0)
                _aCxm(0) = sPathDBFE & "CXME" & drEmpresa("COD_LOJA").trim & "." & _Data.ConvData(sDtVda, "T"c)
            End If

            ADOSeven.DBF.Iniciar(_sPath)
            Call Cxm(_dtRetorno)

            For i As Integer = 0 To _aCxm.Length - 1
                _bAbreCxm = False
                _sUsuario = String.Empty
                _bEncontraDtVda = False
                _bEncontrou = False
                ' CXM.DBF and CXME<store>.DBF are skipped. These are exact string comparisons
                ' against the full paths built from sPathDBFE.
                If _aCxm(i) <> sPathDBFE & "CXM.DBF" AndAlso Not _aCxm(i) = sPathDBFE & "CXME" & drEmpresa("COD_LOJA").trim & ".DBF" Then
                    If File.Exists(_aCxm(i)) Then
                        ' Archive date: the stale .cdx is removed and the sale-number filter is
                        ' cleared, so every record of the file is returned.
                        If _oData.DToS(drEmpresa("DTA_FATURAMENTO")) <> sDtVda Then


                            If File.Exists(sPathDBFE & System.IO.Path.GetFileNameWithoutExtension(_aCxm(i)) & ".cdx") Then
                                File.Delete(sPathDBFE & System.IO.Path.GetFileNameWithoutExtension(_aCxm(i)) & ".cdx")
                            End If
                            sNumeroVenda = String.Empty

                        ElseIf _sDTP = String.Empty OrElse _sDTP.Length >= 8 AndAlso _oData.DToS(drEmpresa("DTA_FATURAMENTO")) = _sDTP.Substring(0, 8) Then
                            ' The operator is the file name minus "CXM". For example, CXM07.DBF
                            ' gives "07".
                            _sUsuario = System.IO.Path.GetFileNameWithoutExtension(_aCxm(i))
                            _sUsuario = _sUsuario.Replace("CXM", "")
                            sNumeroVenda = String.Empty
                            ' A sale number is read from web.cfg key "<operator>Nro" only when the
                            ' Vda date equals the requested date. Otherwise no filter applies.
                            If _sDTP <> String.Empty AndAlso _sDTP.Substring(0, 8) = sDtVda Then
                                objINI.VarInis("VDA", _sUsuario & "Nro", sNumeroVenda, CurDir() & "\web.cfg", "R")
                            End If

                        Else
                            sNumeroVenda = String.Empty
                        End If


                        ' One handle is reused per file, so the previous file is closed before the
                        ' next open.
                        If _iCxm >= 0 Then ADOSeven.DBF.CloseDBF(_iCxm)
                        _iCxm = -1
                        ' CXMLOJA.DBF gets its own alias; the other files share the alias "Cxm".
                        If _aCxm(i) = sPathDBFE & "CXMLOJA.DBF" Then
                            _bAbreCxm = ADOSeven.DBF.AbreTMP(_iCxm, "Cxmloja", _aCxm(i), sPathDBF, "Tp_opcx;Nr_doc+Tp_mvcx;", "Cxmloja ", "", False, True, False, True)
                        Else

                            _bAbreCxm = ADOSeven.DBF.AbreTMP(_iCxm, "Cxm", _aCxm(i), sPathDBF, "Tp_opcx;Nr_doc+Tp_mvcx;", "Cxm", "", False, True, False, True)
                        End If
                        If _bAbreCxm Then
                            Call ADOSeven.DBF.RFirst(_iCxm)
                            While Not ADOSeven.DBF.EOF(_iCxm)
                                ' Once a record's nr_doc matches the sale number, _bEncontraDtVda
                                ' stays True and the check is skipped. Later records are then
                                ' added too: with nr_doc 10, 11, 12 and sale 11, the rows for 11
                                ' and 12 are returned.
                                If sNumeroVenda <> String.Empty AndAlso Not _bEncontraDtVda Then
                                    If ADOSeven.DBF.FieldAsString(_iCxm, "nr_doc") <> String.Empty AndAlso Trim(ADOSeven.DBF.FieldAsString(_iCxm, "nr_doc")) = sNumeroVenda Then
                                        _bEncontraDtVda = True
                                    Else
                                        _bEncontraDtVda = False
                                    End If
                                Else
                                    _bEncontraDtVda = True
                                End If

                                ' On the current day the operator from the file name is kept,
                                ' falling back to the first record's cd_user. For archives each
                                ' record's own cd_user is used.
                                If _bDataAtual Then
                                    If _sUsuario = String.Empty Then
                                        _sUsuario = Trim(ADOSeven.DBF.FieldAsString(_iCxm, "cd_user"))
                                    End If
                                Else
                                    _sUsuario = Trim(ADOSeven.DBF.FieldAsString(_iCxm, "cd_user"))
                                End If

                                If _bEncontraDtVda Then
                                    _dDiferenca = Nothing
                                    _bEncontrou = True
                                    ' FieldCampo is tested first, so a table where it returns
                                    ' False, or an empty vl_troco, leaves the change value as
                                    ' Decimal Nothing, which is 0.
                                    If ADOSeven.DBF.FieldCampo(_iCxm, "vl_troco") AndAlso Trim(ADOSeven.DBF.FieldAsString(_iCxm, "vl_troco")) <> String.Empty Then
                                        _dDiferenca = Convert.ToDecimal(Trim(ADOSeven.DBF.FieldAsString(_iCxm, "vl_troco")))
                                    End If

                                    ' The 13 values must match the column order created by Cxm.
                                    _dtRetorno.Rows.Add(
                                    _sUsuario,
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "ds_hist")),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "nr_doc")),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "st_reg")),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "tp_mvcx")),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "tp_opcx").Trim),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "vl_mvcx")),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "dt_mvcx")),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "hr_mvcx")),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "cd_cli")),
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "cd_depn")),
                                    _dDiferenca,
                                    Trim(ADOSeven.DBF.FieldAsString(_iCxm, "hr_stamp"))
                                    )


                                End If
                                ADOSeven.DBF.RNext(_iCxm)
                            End While
                            ' When the stored sale number for today's Vda date matched no record
                            ' in this operator's file, its "<operator>Nro" entry is deleted from
                            ' web.cfg.
                            If Not _bEncontrou AndAlso Not _sDTP = String.Empty AndAlso _sDTP.Substring(0, 8) = sDtVda AndAlso sNumeroVenda.Trim <> String.Empty AndAlso _sUsuario <> String.Empty Then
                                objINI.DelChave("VDA", _sUsuario & "Nro", CurDir() & "\web.cfg")
                            End If
                        Else
                            ' An unopenable file aborts the whole loop. Rows already gathered are
                            ' lost because the exception propagates.
                            Throw New Exception("Não Foi Possível Abrir o Arquivo " & _aCxm(i))
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Throw New Exception(ex.Message & " - BuscaCxm")
        Finally
            ' Only the last file's handle can still be open here; earlier ones were closed at the
            ' top of each pass.
            If _iCxm >= 0 Then ADOSeven.DBF.CloseDBF(_iCxm)
        End Try

        Return _dtRetorno
    End Function

    ''' <summary>
    ''' Reads every record of the store's ECFC archive file for a past sale date into the table
    ''' built by BuildEcfHeaderTable. For the billing date it jumps straight to the end and returns
    ''' a DataTable with no columns.
    ''' </summary>
    Public Shared Function BuscaEcfc(ByVal sDtVda As String) As DataTable

        Dim _iEcf As Integer = -1
        Dim _dtRetorno As New DataTable
        Dim _Data As New Auxiliares.Data
        Dim _sPathFileECX As String
        Dim _bDataAtual As Boolean
        Try
            _dtRetorno = New DataTable
            _bDataAtual = False
            If Not VerificaPath() Then Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaCxm")
            If drEmpresa Is Nothing Then Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaCxm")

            _bDataAtual = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) = sDtVda
            If Not _bDataAtual Then
                ' Path is sPathDBFE plus "ECFC", the trimmed store code, a dot and the ConvData
                ' form of the date.
                _sPathFileECX = sPathDBFE & "ECFC" & drEmpresa("COD_LOJA").trim & "." & _Data.ConvData(sDtVda, "T"c)
            Else
                ' The jump skips table building and opening. The Finally block still runs with
                ' _iEcf at -1, so nothing is closed.
                GoTo _Fim
            End If

            ADOSeven.DBF.Iniciar(_sPath)
            Call BuildEcfHeaderTable(_dtRetorno)
            ' Deletes the existing .cdx for this file before opening, as in the other archive
            ' reads.
            If File.Exists(sPathDBFE & System.IO.Path.GetFileNameWithoutExtension(_sPathFileECX) & ".cdx") Then
                File.Delete(sPathDBFE & System.IO.Path.GetFileNameWithoutExtension(_sPathFileECX) & ".cdx")
            End If
            ' Used fills _iEcf when the "ECF" alias is already open, so that handle is closed
            ' before the alias is opened again. The variable is then reset for AbreTMP.
            ADOSeven.DBF.Used("ECF", _iEcf)
            If _iEcf >= 0 Then ADOSeven.DBF.CloseDBF(_iEcf)
            _iEcf = -1
            ' An empty index expression is passed, so records are read in whatever order RFirst
            ' and RNext give for this open.
            If ADOSeven.DBF.AbreTMP(_iEcf, "ECF", _sPathFileECX, sPathDBF, "", "ECF", "", False, True, False, True) Then

                Call ADOSeven.DBF.RFirst(_iEcf)
                While Not ADOSeven.DBF.EOF(_iEcf)
                    ' The 21 values must follow the column order of BuildEcfHeaderTable.
                    _dtRetorno.Rows.Add(
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_dat"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_trm"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_nro"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_hrz"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_dtz"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_cro"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_coi"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_cof"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_coz"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_nvi"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_nvf"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_gti"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_gtf"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_vdb"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_onf"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_qtc"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_acr"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_vlc"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_dsc"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_cre"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_crz")
                    )
                    ADOSeven.DBF.RNext(_iEcf)
                End While
            Else
                Throw New Exception("Não Foi Possível Abrir o Arquivo " & _sPathFileECX)
            End If
' The label sits inside Try, so the current-day jump still passes through Finally before the
' return.
_Fim:
        Catch ex As Exception
            Throw New Exception(ex.Message & " - BuscaEcfc")
        Finally
            If _iEcf >= 0 Then ADOSeven.DBF.CloseDBF(_iEcf)
        End Try

        Return _dtRetorno

    End Function
    ''' <summary>
    ''' Same flow as BuscaEcfc, but reads the store's "ECFd" archive into BuildEcfDetailTable's
    ''' columns. It likewise returns a column-less table for the billing date.
    ''' </summary>
    Public Shared Function BuscaEcfd(ByVal sDtVda As String) As DataTable

        Dim _iEcf As Integer = -1
        Dim _dtRetorno As New DataTable
        Dim _Data As New Auxiliares.Data
        Dim _sPathFileECX As String
        Dim _bDataAtual As Boolean
        Try
            _dtRetorno = New DataTable
            _bDataAtual = False
            If Not VerificaPath() Then Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaCxm")
            If drEmpresa Is Nothing Then Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaCxm")

            _bDataAtual = _oData.DToS(drEmpresa("DTA_FATURAMENTO")) = sDtVda
            If Not _bDataAtual Then
                ' The prefix is "ECFd", then the trimmed store code, a dot and the converted date.
                _sPathFileECX = sPathDBFE & "ECFd" & drEmpresa("COD_LOJA").trim & "." & _Data.ConvData(sDtVda, "T"c)
            Else
                GoTo _Fim
            End If

            ADOSeven.DBF.Iniciar(_sPath)
            Call BuildEcfDetailTable(_dtRetorno)
            If File.Exists(sPathDBFE & System.IO.Path.GetFileNameWithoutExtension(_sPathFileECX) & ".cdx") Then
                File.Delete(sPathDBFE & System.IO.Path.GetFileNameWithoutExtension(_sPathFileECX) & ".cdx")
            End If
            ADOSeven.DBF.Used("ECF", _iEcf)
            ' Closes any handle already holding the "ECF" alias, since BuscaEcfc and this method
            ' use the same alias.
            If _iEcf >= 0 Then ADOSeven.DBF.CloseDBF(_iEcf)
            _iEcf = -1
            If ADOSeven.DBF.AbreTMP(_iEcf, "ECF", _sPathFileECX, sPathDBF, "", "ECF", "", False, True, False, True) Then

                Call ADOSeven.DBF.RFirst(_iEcf)
                While Not ADOSeven.DBF.EOF(_iEcf)
                    ' The seven values must match the column order of BuildEcfDetailTable.
                    _dtRetorno.Rows.Add(
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_dat"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_trm"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_nro"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_cdt"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_trb"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_vlr"),
                        ADOSeven.DBF.FieldAsString(_iEcf, "ecf_icm")
                    )
                    ADOSeven.DBF.RNext(_iEcf)
                End While
            Else
                Throw New Exception("Não Foi Possível Abrir o Arquivo " & _sPathFileECX)
            End If
_Fim:
        Catch ex As Exception
            Throw New Exception(ex.Message & " - BuscaEcfd")
        Finally
            ' Runs on success, on error and after the current-day jump, closing only a handle
            ' AbreTMP actually returned.
            If _iEcf >= 0 Then ADOSeven.DBF.CloseDBF(_iEcf)
        End Try

        Return _dtRetorno

    End Function

End Class
