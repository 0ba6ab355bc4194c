' Reads sales, sale items, account titles and lookup-table entries from dBase files through
' Conexao.ADOSeven.DBF and copies each record's fields, as strings, into a DataTable. The columns
' of each table are set up by Vdre, Item, Tabcta or ConstrucaoTabdiv. BuscaVdre picks its source
' by date: for the store's current billing date it lists sale numbers from VDAPEDC.DBF and reads
' each sale's own D<number>.dbf, and for any other date it reads a per-store, per-date VDRE file.
' BuscaItem reads one sale's D file and looks up each item's description in PRDBAS.dbf,
' BuscaTabcta reads a per-date FCTA file, and BuscaTabdiv filters tabdiv.dbf by code and type.
' Every method starts its file handles at -1, closes the non-negative ones in Finally, and
' rethrows failures as a new Exception with a method label in the message.
Imports System.IO

Partial Public Class ClassCaixa

    ''' <summary>
    ''' Returns the item rows of one sale, or of every sale when sNroVda is empty, for the date
    ''' sDtaVda. Because the Catch wraps every failure, the caller gets a plain Exception that
    ''' carries only the message text.
    ''' </summary>
    Public Shared Function BuscaVdre(sNroVda As String, sDtaVda As String) As DataTable

        ' Both handles start at -1 further down, so the closes after each loop and in Finally act
        ' only on handles that an open call has set to a non-negative value.
        Dim iVdre, iItv As Integer
        Dim bPriBusca As Boolean
        Dim sNomeArq As String = String.Empty
        ' These are declared once for the whole method and are not reset per record or per file,
        ' so a blank QT_PED or VL_VDA keeps the value read from the record before it, even when
        ' that record came from an earlier sale's file.
        Dim dVlVda, dQtPed As Decimal
        Dim dtVdre As DataTable
        Dim dtNroVda As New DataTable

        Try
            dtVdre = New DataTable
            ' Assigning Nothing to a Decimal gives 0, so the first record's filter works from zero
            ' when its fields are blank.
            dQtPed = Nothing
            dVlVda = Nothing
            iVdre = -1
            iItv = -1
            bPriBusca = False

            If Not VerificaPath() Then Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaVdre")

            If Auxiliares.Publicas.drEmpresa Is Nothing Then Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaVdre")

            ' Vdre defines the columns of dtVdre. The Rows.Add calls below pass their values by
            ' position, so their order must follow that layout.
            Call Vdre(dtVdre)

            ' The branch is chosen by text equality, so sDtaVda must be in the same form that
            ' _oData.DToS produces for the billing date, or the current-day path is never taken.
            If _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))) = sDtaVda Then

                sNomeArq = "VDAPEDC.DBF"

                ' Verificação da data para filrar em qual arquivo está o cupom
                If Conexao.ADOSeven.DBF.SvAbreArq(iItv, "Vd1", Auxiliares.Publicas.sPathDBFE & sNomeArq, Auxiliares.Publicas.sPathDBF, False, False, False) Then

                    ' Sale numbers are gathered in the order that index vd11 gives, and the
                    ' per-sale reading below follows that same order.
                    Conexao.ADOSeven.DBF.Index(iItv, "vd11")
                    Conexao.ADOSeven.DBF.RFirst(iItv)

                    dtNroVda.Columns.Add("nr_vda")

                    Do While Not Conexao.ADOSeven.DBF.EOF(iItv)

                        ' Only records whose trimmed st_reg is "Q" or "D" add a sale number. A
                        ' sale whose records all have another status gets no rows.
                        If Conexao.ADOSeven.DBF.FieldAsString(iItv, "st_reg").Trim = "Q" OrElse Conexao.ADOSeven.DBF.FieldAsString(iItv, "st_reg").Trim = "D" Then
                            ' An empty sNroVda collects every qualifying sale. Otherwise the
                            ' trimmed numbers must match exactly, so " 12" matches "12".
                            If sNroVda = String.Empty OrElse Conexao.ADOSeven.DBF.FieldAsString(iItv, "nr_vda").Trim = sNroVda.Trim Then
                                dtNroVda.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iItv, "nr_vda").Trim)
                            End If
                        End If

                        Conexao.ADOSeven.DBF.RNext(iItv)
                    Loop

                End If

                ' Fecha arquivo
                If iItv >= 0 Then
                    ' The sale-number file is closed before the per-sale files are opened. Opening
                    ' them into iVdre does not disturb iItv.
                    Conexao.ADOSeven.DBF.CloseDBF(iItv)
                End If


                ' In this branch sNroVda is overwritten on each pass. Only the requested sale is
                ' collected, or every sale when sNroVda is empty.
                For iCont As Integer = 0 To dtNroVda.Rows.Count - 1

                    sNroVda = dtNroVda.Rows(iCont).Item("nr_vda").trim

                    ' A sale with no D file in sPathDBF is skipped without error. A file that
                    ' exists but fails to open throws at the Else below.
                    If File.Exists(Auxiliares.Publicas.sPathDBF & "D" & sNroVda & ".dbf") Then

                        sNomeArq = "D" & sNroVda & ".dbf"

                        If Conexao.ADOSeven.DBF.AbreTMP(iVdre, "Pro", Auxiliares.Publicas.sPathDBFE & sNomeArq, Auxiliares.Publicas.sPathDBF, "", "Pro", "", False, True, False, False) Then

                            Do While Not Conexao.ADOSeven.DBF.EOF(iVdre)

                                ' The filter below keeps a record when its quantity is positive,
                                ' or when it is negative and the value is zero. QT_PED "-1" with
                                ' VL_VDA "0" is kept, and QT_PED "-1" with VL_VDA "3" is dropped.
                                If Conexao.ADOSeven.DBF.FieldAsString(iVdre, "QT_PED").Trim <> String.Empty Then
                                    dQtPed = Convert.ToDecimal(Conexao.ADOSeven.DBF.FieldAsString(iVdre, "QT_PED"))
                                End If

                                If Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_VDA").Trim <> String.Empty Then
                                    dVlVda = Convert.ToDecimal(Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_VDA"))
                                End If

                                ' Records whose ST_REG is exactly "C" are never copied, whatever
                                ' their quantity.
                                If Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ST_REG") <> "C" Then

                                    If dQtPed > 0 OrElse (dQtPed < 0 AndAlso dVlVda = 0) Then

                                        ' Twenty-two values are passed, with the sale number from
                                        ' dtNroVda rather than the file, and the PC_DSC
                                        ' percentages in positions 19 to 21. Rows.Add leaves any
                                        ' further columns at their default value.
                                        dtVdre.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_ADM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_CRM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRD"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_RCTA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_USER"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_USU"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DT_RCTA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DS_END"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ID_SEQFIS"), dtNroVda.Rows(iCont).Item("nr_vda").trim, Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_DOC"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_DUR"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_LOTE"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DT_VENC"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ST_REG"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_VDA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_LIQ"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "PC_DSC1"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "PC_DSC2"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "PC_DSC3"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "QT_PED"))

                                    End If
                                End If

                                Conexao.ADOSeven.DBF.RNext(iVdre)
                            Loop

                            ' Each sale's file is closed before the next pass opens another file
                            ' into iVdre.
                            If iVdre >= 0 Then
                                Conexao.ADOSeven.DBF.CloseDBF(iVdre)
                            End If

                        Else
                            Throw New Exception("Buscavdre - Não foi Possível Abrir o Arquivo " & sNomeArq & ".")
                        End If

                    End If

                Next

            Else

                ' The file name is built from "VDRE", the store code and an extension that
                ' _oData.ConvData makes from the sale date, so each date has its own file in
                ' sPathDBFE.
                sNomeArq = "VDRE" & Auxiliares.Publicas.drEmpresa.Item("COD_LOJA") & "." & _oData.ConvData(sDtaVda, "T"c)

                ' An existing .cdx with the same base name is deleted first, so the open below
                ' runs without an earlier index file of that name.
                If File.Exists(Auxiliares.Publicas.sPathDBFE & Path.GetFileNameWithoutExtension(sNomeArq) & ".cdx") Then
                    File.Delete(Auxiliares.Publicas.sPathDBFE & Path.GetFileNameWithoutExtension(sNomeArq) & ".cdx")
                End If


                Dim bVdre As Boolean = Conexao.ADOSeven.DBF.AbreTMP(iVdre, "Vdre", Auxiliares.Publicas.sPathDBFE & sNomeArq, Auxiliares.Publicas.sPathDBF, "Nr_vda;", "Vdre", "", False, True, False, True)

                ' The index is set whether or not the open succeeded. The records are read only
                ' when bVdre is True.
                Conexao.ADOSeven.DBF.Index(iVdre, "VDRE1")

                ' bPriBusca marks the first pass of the loop, when the sale is sought by key
                ' rather than compared.
                bPriBusca = True

                If bVdre Then

                    Conexao.ADOSeven.DBF.RFirst(iVdre)
                    ' The width of nr_vda is used to pad sNroVda with spaces to the stored width.
                    ' With a width of 6, "123" becomes a six-character key.
                    Dim iLinha As Integer = Conexao.ADOSeven.DBF.LengthCampo(iVdre, "nr_vda")

                    Do While Not Conexao.ADOSeven.DBF.EOF(iVdre)

                        If sNroVda <> String.Empty Then

                            If bPriBusca Then

                                ' On the first pass, Find positions the file at the requested sale
                                ' and throws if the sale is absent. Later passes rely on VDRE1
                                ' keeping a sale's records together, and they stop at the first
                                ' record whose padded NR_VDA differs.
                                If Not Conexao.ADOSeven.DBF.Find(iVdre, Auxiliares.Publicas.objSTR.PadL(sNroVda, iLinha, " "c), True, False) Then
                                    Throw New Exception("Não Foi Possível Achar a Venda " & sNroVda & " no Arquivo " & sNomeArq)
                                End If

                                bPriBusca = False

                            Else
                                If Auxiliares.Publicas.objSTR.PadL(sNroVda, iLinha, " "c) <> Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_VDA") Then
                                    Exit Do
                                End If
                            End If

                        End If

                        ' Unlike the current-day branch, every record is copied with no status or
                        ' quantity filter. Twenty-six values are passed, with VL_DSC amounts in
                        ' positions 19 to 21 and four more fields after QT_ATEN.
                        dtVdre.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_ADM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_CRM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRD"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_RCTA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_USER"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_USU"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DT_RCTA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DS_END"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ID_SEQFIS"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_VDA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_DOC"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_DUR"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_LOTE"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DT_VENC"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ST_REG"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_VDA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_LIQ"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_DSC1"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_DSC2"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_DSC3"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "QT_ATEN"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_DSCF"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ID_ACUCLI"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_DSCCX"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_FRET"))

                        Conexao.ADOSeven.DBF.RNext(iVdre)
                    Loop

                End If

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message & " - BuscaVdre")
        Finally

            ' On a normal exit, a handle already closed after its loop is passed to CloseDBF again
            ' here, because the variable still holds its last value.
            If iVdre >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iVdre)
            End If

            If iItv >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iItv)
            End If

        End Try

        Return dtVdre

    End Function

    ''' <summary>
    ''' Returns the items of one sale from its D file, with each product's description added from
    ''' PRDBAS.dbf. The Catch labels its errors " - BuscaVdre", the same label that BuscaVdre uses.
    ''' </summary>
    Public Shared Function BuscaItem(sNroVda As String) As DataTable
        Dim dtVdre As DataTable
        Dim iVdre, iProdut As Integer
        Dim bPriBusca As Boolean
        Dim sNomeArq As String = New String(String.Empty)
        Dim sDsPrd As New String(String.Empty)

        Try
            ' If the sale's D file is missing, Exit Try leaves before Item runs, so the caller
            ' receives a table with no columns.
            dtVdre = New DataTable
            Dim iPrmExc As Decimal = 0
            Dim iValorTotal As Decimal = 0
            Dim bClirec As Boolean
            iVdre = -1
            iProdut = -1
            bPriBusca = False

            If Not VerificaPath() Then Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaVdre")

            If Auxiliares.Publicas.drEmpresa Is Nothing Then Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaVdre")

            ' Itens Do cupom
            If Not File.Exists(Auxiliares.Publicas.sPathDBF & "D" & sNroVda & ".dbf") Then Exit Try

            sNomeArq = "D" & sNroVda & ".dbf"

            Dim blPro As Boolean = Conexao.ADOSeven.DBF.AbreTMP(iVdre, "Pro", Auxiliares.Publicas.sPathDBFE & sNomeArq, Auxiliares.Publicas.sPathDBF, "nr_vda;", "Pro", "", False, True, False, False)

            ' bClirec is a local Boolean and is False on entry, so the product file is opened on
            ' every call.
            If Not bClirec Then
                bClirec = Conexao.ADOSeven.DBF.SvAbreArq(iProdut, "PR1", Auxiliares.Publicas.sPathDBF & "PRDBAS.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)
            End If

            ' Item defines the columns here. The Rows.Add below must keep its 35 values in that
            ' order.
            Call Item(dtVdre)

            If blPro Then

                Conexao.ADOSeven.DBF.RFirst(iVdre)
                ' The description lookups below use index pr11 of the product file.
                Conexao.ADOSeven.DBF.Index(iProdut, "pr11")
                ' The key is padded to the width of nr_vda, as in BuscaVdre.
                Dim iLinha As Integer = Conexao.ADOSeven.DBF.LengthCampo(iVdre, "nr_vda")

                Do While Not Conexao.ADOSeven.DBF.EOF(iVdre)

                    If sNroVda <> String.Empty Then

                        If bPriBusca Then

                            If Not Conexao.ADOSeven.DBF.Find(iVdre, Auxiliares.Publicas.objSTR.PadL(sNroVda, iLinha, " "c), True, False) Then
                                Throw New Exception("Não Foi Possível Achar a Venda " & sNroVda & " no Arquivo " & sNomeArq)
                            End If

                            bPriBusca = False

                        Else
                            If Auxiliares.Publicas.objSTR.PadL(sNroVda, iLinha, " "c) <> Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_VDA") Then
                                Exit Do
                            End If
                        End If

                    End If

                    If Conexao.ADOSeven.DBF.FieldAsString(iVdre, "QT_PED").Trim <> String.Empty Then
                        ' The quantity is read as Decimal. A blank field keeps the previous
                        ' record's value.
                        iPrmExc = Convert.ToDecimal(Conexao.ADOSeven.DBF.FieldAsString(iVdre, "QT_PED"))
                    End If

                    If Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_VDA").Trim <> String.Empty Then
                        ' The value is read as Decimal in the same way.
                        iValorTotal = Convert.ToDecimal(Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_VDA"))
                    End If

                    If Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ST_REG") <> "C" Then

                        ' AndAlso binds tighter than OrElse, so this test is the same as the one
                        ' in BuscaVdre: a positive quantity, or a negative quantity with a zero
                        ' value.
                        If iPrmExc > 0 OrElse iPrmExc < 0 AndAlso iValorTotal = 0 Then
                            ' The description is cleared for each item, so a product that is not
                            ' found gets an empty description rather than the previous item's.
                            sDsPrd = String.Empty
                            ' The product is sought with the prefixes "A", then "E", then a space,
                            ' before CD_PRD, and the first hit wins. CD_PRD "7891" tries "A7891",
                            ' "E7891" and " 7891".
                            If Conexao.ADOSeven.DBF.Find(iProdut, "A" & Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRD"), True, False) Then
                                sDsPrd = (Conexao.ADOSeven.DBF.FieldAsString(iProdut, "DS_PRD")) _
                                    .Trim
                            ElseIf Conexao.ADOSeven.DBF.Find(iProdut, "E" & Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRD"), True, False) Then
                                sDsPrd = (Conexao.ADOSeven.DBF.FieldAsString(iProdut, "DS_PRD")) _
                                .Trim
                            ElseIf Conexao.ADOSeven.DBF.Find(iProdut, " " & Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRD"), True, False) Then
                                sDsPrd = (Conexao.ADOSeven.DBF.FieldAsString(iProdut, "DS_PRD")) _
                                   .Trim

                            End If

                            ' Positions 24 to 27 are filled with empty strings, and the
                            ' description goes in position 28, between QT_PED and ID_CID.
                            dtVdre.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_ADM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_CPG"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_CRM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRD"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_PRM"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_RCTA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_USER"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "CD_USU"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DT_RCTA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DS_END"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ID_SEQFIS"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_VDA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_DOC"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_DUR"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "NR_LOTE"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DT_VENC"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ST_REG"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_VDA"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_LIQ"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "PC_DSC1"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "PC_DSC2"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "PC_DSC3"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "QT_PED"), String.Empty, String.Empty, String.Empty, String.Empty, sDsPrd, Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ID_CID"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DS_PAC"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ID_USP"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "ID_SEX"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "VL_REEMB"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "QT_ATEN"), Conexao.ADOSeven.DBF.FieldAsString(iVdre, "DT_FAB"))

                        End If
                    End If

                    Conexao.ADOSeven.DBF.RNext(iVdre)
                Loop

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message & " - BuscaVdre")

        Finally

            ' Both the sale file and the product file are closed here, whether the loop ended
            ' normally or by an exception.
            If iVdre >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iVdre)
            End If

            If iProdut >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iProdut)
            End If

        End Try

        Return dtVdre
    End Function
    ''' <summary>
    ''' Returns the account-title records for the date sData, either all of them or only those of
    ''' title sTitulo.
    ''' </summary>
    Public Shared Function BuscaTabcta(sTitulo As String, sData As String, sDtAtual As String, sCodLoja As String) As DataTable

        Dim iTabcta As Integer
        Dim dtTabcta As DataTable
        Dim bPriBusca, bBusca As Boolean
        Dim sNomeArq, sBusca As String
        ' A local Auxiliares.Data builds the file name here, while the other methods use the
        ' shared _oData.
        Dim oData As New Auxiliares.Data

        Try
            bPriBusca = False
            bBusca = False
            dtTabcta = New DataTable
            iTabcta = -1

            If Not VerificaPath() Then Throw New Exception("Não Foi Possível Encontrar Caminho do Sistema - BuscaTabcta")

            If Auxiliares.Publicas.drEmpresa Is Nothing Then Throw New Exception("Não Foi Possível Acessar Dados Da Loja - BuscaTabcta")

            If sDtAtual = String.Empty Then
                _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO")))
            End If

            ' The name is made from "FCTA", the trimmed store code and an extension that ConvData
            ' makes from sData, and it lives in sPathDBFE.
            sNomeArq = Auxiliares.Publicas.sPathDBFE & "FCTA" & Auxiliares.Publicas.drEmpresa.Item("COD_LOJA").trim & "." & oData.ConvData(sData, "T"c)

            ' A missing file returns a table without columns, because Tabcta has not yet run.
            If Not File.Exists(sNomeArq) Then Exit Try

            Dim bTabcta As Boolean = Conexao.ADOSeven.DBF.SvAbreArq(iTabcta, "Tabcta", sNomeArq, Auxiliares.Publicas.sPathDBF, False, False, False)

            Call Tabcta(dtTabcta)

            ' Reading starts only when the open reports success and the handle is non-negative.
            If bTabcta AndAlso iTabcta >= 0 Then

                Conexao.ADOSeven.DBF.RFirst(iTabcta)
                Dim iLinha As Integer = Conexao.ADOSeven.DBF.LengthCampo(iTabcta, "nr_tit")

                Do While Not Conexao.ADOSeven.DBF.EOF(iTabcta)

                    ' When a title is given, the file is sought once with the key "R" plus the
                    ' title, and the call throws if it is not found. Its records are then read
                    ' until nr_tit changes. With an empty title, every record is returned.
                    If sTitulo <> String.Empty AndAlso Not bPriBusca Then

                        ' The key is "R" followed by the title as given, without padding or
                        ' trimming.
                        sBusca = "R" & sTitulo

                        If Not Conexao.ADOSeven.DBF.Find(iTabcta, sBusca, True, False) Then
                            Throw New Exception("Não Foi Possível Achar o Título " & sTitulo & " no Arquivo " & sNomeArq)
                        End If

                        bPriBusca = True
                        bBusca = True

                    ElseIf sTitulo <> String.Empty Then

                        If bPriBusca Then
                            ' Later records belong to the title only while the trimmed nr_tit
                            ' equals the trimmed sTitulo.
                            bBusca = Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "nr_tit").Trim = sTitulo.Trim
                        Else
                            bBusca = False
                        End If

                    Else
                        bBusca = True
                    End If

                    If bBusca Then

                        dtTabcta.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "cd_bco"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "cd_ccf"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "cd_emp"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "cd_baixa"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "id_dtfix"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "dt_pgant"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "dt_pgtit"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "dt_venc"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "dt_emis"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "ds_obs"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "hr_stamp"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "nr_docpg"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "nr_titbc"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "nr_tit"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "nr_parc"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "nr_paratu"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "nr_perio"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "st_reg"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "tp_cta"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "tp_pgt"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "tp_serv"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "vl_nmdsc"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "vl_nmmor"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "vl_nmmul"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "vl_nmtit"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "vl_pgt"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "cd_cli"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "nr_ped"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "vl_ped"), Conexao.ADOSeven.DBF.FieldAsString(iTabcta, "cd_sld"))

                    Else
                        ' The first record outside the title ends the read. Exit Try passes
                        ' through Finally and then returns the rows gathered so far.
                        Exit Try
                    End If

                    Conexao.ADOSeven.DBF.RNext(iTabcta)
                Loop

            End If

        Catch ex As Exception
            ' The original message follows a fixed prefix and a line break.
            Throw New Exception("Erro BuscaTabCta" & vbNewLine & ex.Message)

        Finally
            If iTabcta >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iTabcta)
            End If

        End Try

        Return dtTabcta

    End Function

    ''' <summary>
    ''' Returns the entries of tabdiv.dbf that match the code sCdTab and the type sTbTab. An empty
    ''' argument is ignored, so with both empty every entry is returned.
    ''' </summary>
    Public Shared Function BuscaTabdiv(sCdTab As String, sTbTab As String) As DataTable

        Dim dt As DataTable
        Dim dtTabdiv As New DataTable
        Dim iItv As Integer = 0

        Try

            iItv = -1
            VerificaPath()
            dt = New DataTable

            ' The DBF layer is started with _sPath before any open in this method.
            Conexao.ADOSeven.DBF.Iniciar(_sPath)

            Call ConstrucaoTabdiv(dtTabdiv)

            ' The file is opened only when alias tbd is not reported in use. If no open happens
            ' and iItv stays negative, the loop is skipped and an empty, column-ready table is
            ' returned.
            If Not Conexao.ADOSeven.DBF.Used("tbd", iItv) Then
                Conexao.ADOSeven.DBF.SvAbreArq(iItv, "tbd", Auxiliares.Publicas.sPathDBF & "tabdiv.dbf", Auxiliares.Publicas.sPathDBF, False, False, False)
            End If

            If iItv >= 0 Then

                ' The rows are added in the order that index tbd1 gives, and every record is
                ' scanned.
                Conexao.ADOSeven.DBF.Index(iItv, "tbd1")
                Conexao.ADOSeven.DBF.RFirst(iItv)

                Do While Not Conexao.ADOSeven.DBF.EOF(iItv)

                    ' All matches trim both sides and compare in upper case, so sCdTab " ab "
                    ' matches a cd_tab of "AB".
                    If sCdTab <> String.Empty AndAlso sTbTab <> String.Empty Then

                        If Trim(Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_tab")).ToUpper = Trim(sCdTab).ToUpper AndAlso Trim(Conexao.ADOSeven.DBF.FieldAsString(iItv, "tp_tab")).ToUpper = Trim(sTbTab).ToUpper Then
                            dtTabdiv.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_aux1"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_aux2"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_tab"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "ds_tab"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "tp_tab"))
                        End If

                    ElseIf sCdTab <> String.Empty Then
                        If Trim(Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_tab")).ToUpper = Trim(sCdTab).ToUpper Then
                            dtTabdiv.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_aux1"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_aux2"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_tab"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "ds_tab"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "tp_tab"))
                        End If

                    ElseIf sTbTab <> String.Empty Then
                        If Trim(Conexao.ADOSeven.DBF.FieldAsString(iItv, "tp_tab")).ToUpper = Trim(sTbTab).ToUpper Then
                            dtTabdiv.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_aux1"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_aux2"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_tab"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "ds_tab"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "tp_tab"))
                        End If
                    Else
                        dtTabdiv.Rows.Add(Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_aux1"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_aux2"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "cd_tab"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "ds_tab"), Conexao.ADOSeven.DBF.FieldAsString(iItv, "tp_tab"))
                    End If

                    Conexao.ADOSeven.DBF.RNext(iItv)
                Loop

            End If

            ' dt receives the filled table only when the scan finishes. Otherwise it keeps a table
            ' without columns.
            dt = dtTabdiv

        Catch exT As Threading.ThreadAbortException
            ' A thread abort is not wrapped like other errors. dt is set to a new table with no
            ' columns.
            dt = New DataTable

        Catch ex As Exception
            Throw New Exception("Erro Tabdiv" & vbNewLine & ex.Message)

        Finally
            If iItv >= 0 Then
                Conexao.ADOSeven.DBF.CloseDBF(iItv)
            End If

        End Try

        ' The table returned is dt rather than dtTabdiv, so the result depends on which path above
        ' set it.
        Return dt
    End Function


End Class
