' Builds the list of module codes a user may access and returns it as a one-column DataTable for
' the frmEnviar form. With bTotal False, each upper-cased "S" at a fixed position of sAutori1 or
' sAutori2 adds one child code. Parent group codes 300 to 312 are then added for every group that
' got at least one child. With bTotal True, the strings are ignored and a fixed full list of
' parents and children is returned. Any exception, such as a flag string too short for the
' positions read, yields an empty table with no columns instead of a partial list.
Imports CnvSql.Auxiliares.Auxiliar
Imports System.Data.SqlClient
Imports CnvSql.Produto
Imports CnvSql.Conexao
Imports CnvSql.Padrao
Imports System.Data.OleDb

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one row per allowed module code, each stored as a three-digit string in the Modulo
    ''' column. In the flag path, child rows come first in position order and parent rows are
    ''' appended after them. In the total path, parents come first. Each code appears at most once
    ''' in either path, so callers can treat the rows as a set.
    ''' </summary>
    Private Function VerAutorizacao(sAutori1 As String, sAutori2 As String, bTotal As Boolean) As System.Data.DataTable
        ' Any failure inside, including an out-of-range Substring on a short flag string, falls
        ' through to the Catch. The rows built so far are then discarded rather than returned.
        Try
            Dim oTable As New System.Data.DataTable
            ' The column is added without a type, so it holds strings. That is why the parent
            ' filters below compare against quoted literals such as '320'.
            oTable.Columns.Add("Modulo")
            With oTable
                ' A True bTotal skips every Substring call, so in that path the flag strings may
                ' be empty, short or Nothing without causing an error.
                If bTotal = False Then
                    ' In Visual Basic a Nothing string compares equal to String.Empty, so Nothing
                    ' skips this block just as an empty string does. Any other value must be at
                    ' least 149 characters long, because the last check reads index 148. A shorter
                    ' string throws, and the caller gets the empty column-less table from the
                    ' Catch.
                    If sAutori1 <> String.Empty Then
                        ' Positions are read in blocks of ten. For indexes 0 to 100, the code is
                        ' 320 + 20 * (index \ 10) + (index Mod 10). For example, index 12 gives
                        ' 320 + 20 + 2 = 342, and index 73 gives 320 + 140 + 3 = 463. ToUpper
                        ' means a lowercase "s" counts the same as "S". Any other character,
                        ' including "N" or a space, adds nothing.
                        If sAutori1.ToUpper.Substring(0, 1) = "S" Or bTotal = True Then .Rows.Add({"320"})
                        If sAutori1.ToUpper.Substring(1, 1) = "S" Or bTotal = True Then .Rows.Add({"321"})
                        If sAutori1.ToUpper.Substring(2, 1) = "S" Or bTotal = True Then .Rows.Add({"322"})
                        If sAutori1.ToUpper.Substring(3, 1) = "S" Or bTotal = True Then .Rows.Add({"323"})
                        If sAutori1.ToUpper.Substring(4, 1) = "S" Or bTotal = True Then .Rows.Add({"324"})
                        If sAutori1.ToUpper.Substring(5, 1) = "S" Or bTotal = True Then .Rows.Add({"325"})
                        If sAutori1.ToUpper.Substring(6, 1) = "S" Or bTotal = True Then .Rows.Add({"326"})
                        If sAutori1.ToUpper.Substring(7, 1) = "S" Or bTotal = True Then .Rows.Add({"327"})
                        ' Indexes 8 and 9 are never read, so the first block yields only 320 to
                        ' 327. In later blocks, the unread tail positions are likewise ignored.
                        If sAutori1.ToUpper.Substring(10, 1) = "S" Or bTotal = True Then .Rows.Add({"340"})
                        If sAutori1.ToUpper.Substring(11, 1) = "S" Or bTotal = True Then .Rows.Add({"341"})
                        If sAutori1.ToUpper.Substring(12, 1) = "S" Or bTotal = True Then .Rows.Add({"342"})
                        If sAutori1.ToUpper.Substring(13, 1) = "S" Or bTotal = True Then .Rows.Add({"343"})
                        If sAutori1.ToUpper.Substring(14, 1) = "S" Or bTotal = True Then .Rows.Add({"344"})
                        If sAutori1.ToUpper.Substring(15, 1) = "S" Or bTotal = True Then .Rows.Add({"345"})
                        If sAutori1.ToUpper.Substring(16, 1) = "S" Or bTotal = True Then .Rows.Add({"346"})
                        If sAutori1.ToUpper.Substring(17, 1) = "S" Or bTotal = True Then .Rows.Add({"347"})
                        If sAutori1.ToUpper.Substring(18, 1) = "S" Or bTotal = True Then .Rows.Add({"348"})
                        If sAutori1.ToUpper.Substring(19, 1) = "S" Or bTotal = True Then .Rows.Add({"349"})
                        If sAutori1.ToUpper.Substring(20, 1) = "S" Or bTotal = True Then .Rows.Add({"360"})
                        If sAutori1.ToUpper.Substring(21, 1) = "S" Or bTotal = True Then .Rows.Add({"361"})
                        If sAutori1.ToUpper.Substring(22, 1) = "S" Or bTotal = True Then .Rows.Add({"362"})
                        If sAutori1.ToUpper.Substring(23, 1) = "S" Or bTotal = True Then .Rows.Add({"363"})
                        If sAutori1.ToUpper.Substring(24, 1) = "S" Or bTotal = True Then .Rows.Add({"364"})
                        If sAutori1.ToUpper.Substring(25, 1) = "S" Or bTotal = True Then .Rows.Add({"365"})
                        If sAutori1.ToUpper.Substring(26, 1) = "S" Or bTotal = True Then .Rows.Add({"366"})
                        If sAutori1.ToUpper.Substring(27, 1) = "S" Or bTotal = True Then .Rows.Add({"367"})
                        If sAutori1.ToUpper.Substring(28, 1) = "S" Or bTotal = True Then .Rows.Add({"368"})
                        If sAutori1.ToUpper.Substring(30, 1) = "S" Or bTotal = True Then .Rows.Add({"380"})
                        If sAutori1.ToUpper.Substring(31, 1) = "S" Or bTotal = True Then .Rows.Add({"381"})
                        If sAutori1.ToUpper.Substring(32, 1) = "S" Or bTotal = True Then .Rows.Add({"382"})
                        If sAutori1.ToUpper.Substring(33, 1) = "S" Or bTotal = True Then .Rows.Add({"383"})
                        If sAutori1.ToUpper.Substring(34, 1) = "S" Or bTotal = True Then .Rows.Add({"384"})
                        If sAutori1.ToUpper.Substring(35, 1) = "S" Or bTotal = True Then .Rows.Add({"385"})
                        If sAutori1.ToUpper.Substring(36, 1) = "S" Or bTotal = True Then .Rows.Add({"386"})
                        If sAutori1.ToUpper.Substring(37, 1) = "S" Or bTotal = True Then .Rows.Add({"387"})
                        If sAutori1.ToUpper.Substring(40, 1) = "S" Or bTotal = True Then .Rows.Add({"400"})
                        If sAutori1.ToUpper.Substring(41, 1) = "S" Or bTotal = True Then .Rows.Add({"401"})
                        If sAutori1.ToUpper.Substring(42, 1) = "S" Or bTotal = True Then .Rows.Add({"402"})
                        If sAutori1.ToUpper.Substring(43, 1) = "S" Or bTotal = True Then .Rows.Add({"403"})
                        If sAutori1.ToUpper.Substring(44, 1) = "S" Or bTotal = True Then .Rows.Add({"404"})
                        If sAutori1.ToUpper.Substring(45, 1) = "S" Or bTotal = True Then .Rows.Add({"405"})
                        If sAutori1.ToUpper.Substring(46, 1) = "S" Or bTotal = True Then .Rows.Add({"406"})
                        If sAutori1.ToUpper.Substring(47, 1) = "S" Or bTotal = True Then .Rows.Add({"407"})
                        If sAutori1.ToUpper.Substring(48, 1) = "S" Or bTotal = True Then .Rows.Add({"408"})
                        If sAutori1.ToUpper.Substring(50, 1) = "S" Or bTotal = True Then .Rows.Add({"420"})
                        If sAutori1.ToUpper.Substring(51, 1) = "S" Or bTotal = True Then .Rows.Add({"421"})
                        If sAutori1.ToUpper.Substring(52, 1) = "S" Or bTotal = True Then .Rows.Add({"422"})
                        If sAutori1.ToUpper.Substring(53, 1) = "S" Or bTotal = True Then .Rows.Add({"423"})
                        If sAutori1.ToUpper.Substring(54, 1) = "S" Or bTotal = True Then .Rows.Add({"424"})
                        If sAutori1.ToUpper.Substring(55, 1) = "S" Or bTotal = True Then .Rows.Add({"425"})
                        If sAutori1.ToUpper.Substring(56, 1) = "S" Or bTotal = True Then .Rows.Add({"426"})
                        ' Index 60 is the only position read in its block and gives 440. Indexes
                        ' 61 to 69 have no effect.
                        If sAutori1.ToUpper.Substring(60, 1) = "S" Or bTotal = True Then .Rows.Add({"440"})
                        If sAutori1.ToUpper.Substring(70, 1) = "S" Or bTotal = True Then .Rows.Add({"460"})
                        If sAutori1.ToUpper.Substring(71, 1) = "S" Or bTotal = True Then .Rows.Add({"461"})
                        If sAutori1.ToUpper.Substring(72, 1) = "S" Or bTotal = True Then .Rows.Add({"462"})
                        If sAutori1.ToUpper.Substring(73, 1) = "S" Or bTotal = True Then .Rows.Add({"463"})
                        If sAutori1.ToUpper.Substring(74, 1) = "S" Or bTotal = True Then .Rows.Add({"464"})
                        If sAutori1.ToUpper.Substring(75, 1) = "S" Or bTotal = True Then .Rows.Add({"465"})
                        If sAutori1.ToUpper.Substring(76, 1) = "S" Or bTotal = True Then .Rows.Add({"466"})
                        If sAutori1.ToUpper.Substring(80, 1) = "S" Or bTotal = True Then .Rows.Add({"480"})
                        If sAutori1.ToUpper.Substring(81, 1) = "S" Or bTotal = True Then .Rows.Add({"481"})
                        If sAutori1.ToUpper.Substring(82, 1) = "S" Or bTotal = True Then .Rows.Add({"482"})
                        If sAutori1.ToUpper.Substring(83, 1) = "S" Or bTotal = True Then .Rows.Add({"483"})
                        If sAutori1.ToUpper.Substring(84, 1) = "S" Or bTotal = True Then .Rows.Add({"484"})
                        If sAutori1.ToUpper.Substring(85, 1) = "S" Or bTotal = True Then .Rows.Add({"485"})
                        If sAutori1.ToUpper.Substring(86, 1) = "S" Or bTotal = True Then .Rows.Add({"486"})
                        ' Indexes 90 to 99 fill the whole block, giving 500 to 509.
                        If sAutori1.ToUpper.Substring(90, 1) = "S" Or bTotal = True Then .Rows.Add({"500"})
                        If sAutori1.ToUpper.Substring(91, 1) = "S" Or bTotal = True Then .Rows.Add({"501"})
                        If sAutori1.ToUpper.Substring(92, 1) = "S" Or bTotal = True Then .Rows.Add({"502"})
                        If sAutori1.ToUpper.Substring(93, 1) = "S" Or bTotal = True Then .Rows.Add({"503"})
                        If sAutori1.ToUpper.Substring(94, 1) = "S" Or bTotal = True Then .Rows.Add({"504"})
                        If sAutori1.ToUpper.Substring(95, 1) = "S" Or bTotal = True Then .Rows.Add({"505"})
                        If sAutori1.ToUpper.Substring(96, 1) = "S" Or bTotal = True Then .Rows.Add({"506"})
                        If sAutori1.ToUpper.Substring(97, 1) = "S" Or bTotal = True Then .Rows.Add({"507"})
                        If sAutori1.ToUpper.Substring(98, 1) = "S" Or bTotal = True Then .Rows.Add({"508"})
                        If sAutori1.ToUpper.Substring(99, 1) = "S" Or bTotal = True Then .Rows.Add({"509"})
                        ' Index 100 gives 520. No index from 101 to 139 is read.
                        If sAutori1.ToUpper.Substring(100, 1) = "S" Or bTotal = True Then .Rows.Add({"520"})
                        ' Indexes 140 to 148 do not follow the formula above. They map to 560 to
                        ' 568, so 140 gives 560 and 148 gives 568.
                        If sAutori1.ToUpper.Substring(140, 1) = "S" Or bTotal = True Then .Rows.Add({"560"})
                        If sAutori1.ToUpper.Substring(141, 1) = "S" Or bTotal = True Then .Rows.Add({"561"})
                        If sAutori1.ToUpper.Substring(142, 1) = "S" Or bTotal = True Then .Rows.Add({"562"})
                        If sAutori1.ToUpper.Substring(143, 1) = "S" Or bTotal = True Then .Rows.Add({"563"})
                        If sAutori1.ToUpper.Substring(144, 1) = "S" Or bTotal = True Then .Rows.Add({"564"})
                        If sAutori1.ToUpper.Substring(145, 1) = "S" Or bTotal = True Then .Rows.Add({"565"})
                        If sAutori1.ToUpper.Substring(146, 1) = "S" Or bTotal = True Then .Rows.Add({"566"})
                        If sAutori1.ToUpper.Substring(147, 1) = "S" Or bTotal = True Then .Rows.Add({"567"})
                        If sAutori1.ToUpper.Substring(148, 1) = "S" Or bTotal = True Then .Rows.Add({"568"})
                    End If

                    ' The second string is read independently of the first. It needs at least 92
                    ' characters because index 91 is the last one checked. A shorter non-empty
                    ' value throws into the Catch even if sAutori1 was fine.
                    If sAutori2 <> String.Empty Then
                        ' Indexes 10 to 16 give 350 to 356, extending the 340 block that sAutori1
                        ' fills up to 349. For example, an "S" at index 13 adds 353.
                        If sAutori2.ToUpper.Substring(10, 1) = "S" Or bTotal = True Then .Rows.Add({"350"})
                        If sAutori2.ToUpper.Substring(11, 1) = "S" Or bTotal = True Then .Rows.Add({"351"})
                        If sAutori2.ToUpper.Substring(12, 1) = "S" Or bTotal = True Then .Rows.Add({"352"})
                        If sAutori2.ToUpper.Substring(13, 1) = "S" Or bTotal = True Then .Rows.Add({"353"})
                        If sAutori2.ToUpper.Substring(14, 1) = "S" Or bTotal = True Then .Rows.Add({"354"})
                        If sAutori2.ToUpper.Substring(15, 1) = "S" Or bTotal = True Then .Rows.Add({"355"})
                        If sAutori2.ToUpper.Substring(16, 1) = "S" Or bTotal = True Then .Rows.Add({"356"})
                        ' The remaining positions each add a single code that closes a block from
                        ' sAutori1. Index 20 gives 369, index 40 gives 409, and indexes 90 and 91
                        ' give 510 and 511.
                        If sAutori2.ToUpper.Substring(20, 1) = "S" Or bTotal = True Then .Rows.Add({"369"})
                        If sAutori2.ToUpper.Substring(40, 1) = "S" Or bTotal = True Then .Rows.Add({"409"})
                        If sAutori2.ToUpper.Substring(90, 1) = "S" Or bTotal = True Then .Rows.Add({"510"})
                        If sAutori2.ToUpper.Substring(91, 1) = "S" Or bTotal = True Then .Rows.Add({"511"})
                    End If

                    ' Parent codes are added once both strings are read, whether or not
                    ' sAutori2 is empty, because groups 301, 302, 304 and 309 include codes that
                    ' only sAutori2 adds.
                    ' Column names in a Select filter resolve without regard to case, so
                    ' "modulo" finds the Modulo column. Each parent is checked once, so it
                    ' appears at most once.
                    If oTable.Select("modulo in ('320','321','322','323','324','325','326','327',600)").Length > 0 Then .Rows.Add({"300"})
                    ' If only sAutori2 has an "S" at index 11, the table holds just 351. This
                    ' filter then matches, and 301 is added as the second row.
                    If oTable.Select("modulo in ('340','341','342','343','344','345','346','347','348','349','350','351','352','353','354','355','356')").Length > 0 Then .Rows.Add({"301"})
                    If oTable.Select("modulo in ('360','361','362','363','364','365','366','367','368','369','370')").Length > 0 Then .Rows.Add({"302"})
                    If oTable.Select("modulo in ('380','381','382','383','384','385','386','387','388','389','390')").Length > 0 Then .Rows.Add({"303"})
                    ' Codes in these lists that neither string can add, such as 410 to 412, 614 or
                    ' 615, cannot match in this path. Only the codes produced above decide whether
                    ' a parent is added.
                    If oTable.Select("modulo in ('400','401','402','403','404','405','406','407','408','409','410','411','412','614','615')").Length > 0 Then .Rows.Add({"304"})
                    ' Group 305 is keyed on 420 to 426 from sAutori1 in this path. The listed 601,
                    ' 616 and 617 only ever appear in the total list.
                    If oTable.Select("modulo in ('616','617','601','420','421','422','423','424','425','426')").Length > 0 Then .Rows.Add({"305"})
                    If oTable.Select("modulo in ('440')").Length > 0 Then .Rows.Add({"306"})
                    If oTable.Select("modulo in ('460','461','462','463','464','465','466','467','611')").Length > 0 Then .Rows.Add({"307"})
                    If oTable.Select("modulo in ('480','481','482','483','484','485','486','487','488','490','491')").Length > 0 Then .Rows.Add({"308"})
                    If oTable.Select("modulo in ('500','501','502','503','504','505','506','507','508','509','510','511')").Length > 0 Then .Rows.Add({"309"})
                    If oTable.Select("modulo in ('520')").Length > 0 Then .Rows.Add({"310"})
                    ' No position in either string adds 540, 541 or 542, so in this path 311 is
                    ' never added.
                    If oTable.Select("modulo in ('540','541','542')").Length > 0 Then .Rows.Add({"311"})
                    If oTable.Select("modulo in ('560','561','562','563','564','565','566','567','568','569')").Length > 0 Then .Rows.Add({"312"})
                Else
                    ' The full list starts with all thirteen parents, 300 to 312. Each parent is
                    ' followed by its children in the same order as the filter lists above, so the
                    ' rows group the same way in both paths.
                    .Rows.Add({"300"})
                    .Rows.Add({"301"})
                    .Rows.Add({"302"})
                    .Rows.Add({"303"})
                    .Rows.Add({"304"})
                    .Rows.Add({"305"})
                    .Rows.Add({"306"})
                    .Rows.Add({"307"})
                    .Rows.Add({"308"})
                    .Rows.Add({"309"})
                    .Rows.Add({"310"})
                    .Rows.Add({"311"})
                    .Rows.Add({"312"})
                    .Rows.Add({"320"})
                    .Rows.Add({"321"})
                    .Rows.Add({"322"})
                    .Rows.Add({"323"})
                    .Rows.Add({"324"})
                    .Rows.Add({"325"})
                    .Rows.Add({"326"})
                    .Rows.Add({"327"})
                    ' 600 is placed with the 320 block here, matching its membership in the 300
                    ' filter.
                    .Rows.Add({"600"})
                    .Rows.Add({"340"})
                    .Rows.Add({"341"})
                    .Rows.Add({"342"})
                    .Rows.Add({"343"})
                    .Rows.Add({"344"})
                    .Rows.Add({"345"})
                    .Rows.Add({"346"})
                    .Rows.Add({"347"})
                    .Rows.Add({"348"})
                    .Rows.Add({"349"})
                    .Rows.Add({"350"})
                    .Rows.Add({"351"})
                    .Rows.Add({"352"})
                    .Rows.Add({"353"})
                    .Rows.Add({"354"})
                    .Rows.Add({"355"})
                    .Rows.Add({"356"})
                    .Rows.Add({"360"})
                    .Rows.Add({"361"})
                    .Rows.Add({"362"})
                    .Rows.Add({"363"})
                    .Rows.Add({"364"})
                    .Rows.Add({"365"})
                    .Rows.Add({"366"})
                    .Rows.Add({"367"})
                    .Rows.Add({"368"})
                    .Rows.Add({"369"})
                    .Rows.Add({"370"})
                    .Rows.Add({"380"})
                    .Rows.Add({"381"})
                    .Rows.Add({"382"})
                    .Rows.Add({"383"})
                    .Rows.Add({"384"})
                    .Rows.Add({"385"})
                    .Rows.Add({"386"})
                    .Rows.Add({"387"})
                    ' 388 to 390 exist only in this full list. No flag position produces them.
                    .Rows.Add({"388"})
                    .Rows.Add({"389"})
                    .Rows.Add({"390"})
                    .Rows.Add({"400"})
                    .Rows.Add({"401"})
                    .Rows.Add({"402"})
                    .Rows.Add({"403"})
                    .Rows.Add({"404"})
                    .Rows.Add({"405"})
                    .Rows.Add({"406"})
                    .Rows.Add({"407"})
                    .Rows.Add({"408"})
                    .Rows.Add({"409"})
                    .Rows.Add({"410"})
                    .Rows.Add({"411"})
                    .Rows.Add({"412"})
                    ' 614 and 615 sit with the 400 block, and 616, 617 and 601 with the 420 block,
                    ' following the 304 and 305 filters.
                    .Rows.Add({"614"})
                    .Rows.Add({"615"})
                    .Rows.Add({"616"})
                    .Rows.Add({"617"})
                    .Rows.Add({"601"})
                    .Rows.Add({"420"})
                    .Rows.Add({"421"})
                    .Rows.Add({"422"})
                    .Rows.Add({"423"})
                    .Rows.Add({"424"})
                    .Rows.Add({"425"})
                    .Rows.Add({"426"})
                    .Rows.Add({"440"})
                    .Rows.Add({"460"})
                    .Rows.Add({"461"})
                    .Rows.Add({"462"})
                    .Rows.Add({"463"})
                    .Rows.Add({"464"})
                    .Rows.Add({"465"})
                    .Rows.Add({"466"})
                    ' 467 and 611 belong to the 460 group per the 307 filter and appear only here.
                    ' Likewise 487, 488, 490 and 491 for 308, 540 to 542 for 311, and 569 for 312.
                    .Rows.Add({"467"})
                    .Rows.Add({"611"})
                    .Rows.Add({"480"})
                    .Rows.Add({"481"})
                    .Rows.Add({"482"})
                    .Rows.Add({"483"})
                    .Rows.Add({"484"})
                    .Rows.Add({"485"})
                    .Rows.Add({"486"})
                    .Rows.Add({"487"})
                    .Rows.Add({"488"})
                    .Rows.Add({"490"})
                    .Rows.Add({"491"})
                    .Rows.Add({"500"})
                    .Rows.Add({"501"})
                    .Rows.Add({"502"})
                    .Rows.Add({"503"})
                    .Rows.Add({"504"})
                    .Rows.Add({"505"})
                    .Rows.Add({"506"})
                    .Rows.Add({"507"})
                    .Rows.Add({"508"})
                    .Rows.Add({"509"})
                    .Rows.Add({"510"})
                    .Rows.Add({"511"})
                    .Rows.Add({"520"})
                    .Rows.Add({"540"})
                    .Rows.Add({"541"})
                    .Rows.Add({"542"})
                    .Rows.Add({"560"})
                    .Rows.Add({"561"})
                    .Rows.Add({"562"})
                    .Rows.Add({"563"})
                    .Rows.Add({"564"})
                    .Rows.Add({"565"})
                    .Rows.Add({"566"})
                    .Rows.Add({"567"})
                    .Rows.Add({"568"})
                    .Rows.Add({"569"})
                End If
            End With
            ' In the flag path the table can have the Modulo column but zero rows, when no
            ' position holds an "S". That is different from the Catch result.
            Return oTable
        Catch ex As Exception
            ' The fallback table has no Modulo column. A caller that reads that column by name
            ' must first check Columns.Count or Contains, not just Rows.Count.
            Return New DataTable
        End Try
    End Function

End Class
