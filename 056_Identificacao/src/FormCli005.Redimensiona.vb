' Handles the form's Resize event by placing every label, text box, combo box and check box again,
' one control at a time. Each placement goes through ProPublicas.Resize, which receives the same
' fixed reference size of 807 by 584, the control's coordinates in that reference frame, a third
' numeric argument, the form and the control. The calls follow the screen from top to bottom in
' rows that share a Y value. One Try block covers all the calls, so a failure shows a message and
' skips every placement after it.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports Auxiliares.ValidaAuxiliares
Imports Auxiliares.Enderecos
Imports Almevik.ProPublicas
Imports Almevik.ProProdutoBindingSource
Imports Almevik.ConsisteCampos

Partial Public Class FormCli005
    Inherits System.Windows.Forms.Form


#Region "FormClie005_Resize"

    ''' <summary>
    ''' Runs on every Resize event of the form, including repeated events while the user drags a
    ''' border. The work is the same each time: the reference size never changes, so the result can
    ''' only differ through what the helper reads from the form.
    ''' </summary>
    Private Sub FormCli005_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The reference frame for every coordinate below. All the X and Y pairs fall inside it:
        ' the largest X is 765 and the largest Y is 438.
        Dim TamTela As New Point(807, 584)
        ' One Point is reused for all the calls. X and Y are both assigned before each call, so no
        ' coordinate carries over from the previous control; a new call must set both values.
        Dim PosTela As New Point
        Try
            PosTela.X = 14
            PosTela.Y = 25
            ' The top row begins at the left margin, X 14. The label comes first, then its text
            ' box at X 82 on the same Y of 25.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, clienteLabel)
            PosTela.X = 82
            PosTela.Y = 25
            ' The third argument is 0 for most labels and a positive number for most inputs, such
            ' as 348 here for the client text box.
            ProPublicas.Resize(TamTela, PosTela, 348, Me, clienteTextBox)

            PosTela.X = 437
            PosTela.Y = 25
            ProPublicas.Resize(TamTela, PosTela, 0, Me, debitoLabel)
            PosTela.X = 498
            PosTela.Y = 25
            ' The value labels that show amounts (empDebLabel, empSldLabel, empLimLabel,
            ' funDebLabel, funSldLabel) get 110 even though they are labels. In this they differ
            ' from the caption labels beside them, which get 0.
            ProPublicas.Resize(TamTela, PosTela, 110, Me, empDebLabel)
            PosTela.X = 622
            PosTela.Y = 25
            ProPublicas.Resize(TamTela, PosTela, 0, Me, saldoLabel)
            PosTela.X = 675
            PosTela.Y = 25
            ProPublicas.Resize(TamTela, PosTela, 110, Me, empSldLabel)

            PosTela.X = 14
            PosTela.Y = 56
            ' Second row at Y 56. All nine controls in it are labels, and only empLimLabel gets a
            ' nonzero third argument.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, promocaoLabel)
            PosTela.X = 103
            PosTela.Y = 56
            ProPublicas.Resize(TamTela, PosTela, 0, Me, nr_tabLabel)
            PosTela.X = 185
            PosTela.Y = 56
            ProPublicas.Resize(TamTela, PosTela, 0, Me, ds_prmLabel)
            PosTela.X = 389
            PosTela.Y = 56
            ProPublicas.Resize(TamTela, PosTela, 0, Me, descontoLabel)
            PosTela.X = 473
            PosTela.Y = 56
            ProPublicas.Resize(TamTela, PosTela, 0, Me, pc_dscLabel)
            PosTela.X = 550
            PosTela.Y = 56
            ProPublicas.Resize(TamTela, PosTela, 0, Me, percentLabel)
            PosTela.X = 580
            PosTela.Y = 56
            ProPublicas.Resize(TamTela, PosTela, 0, Me, id_dscLabel)
            PosTela.X = 617
            PosTela.Y = 56
            ProPublicas.Resize(TamTela, PosTela, 0, Me, limiteLabel)
            PosTela.X = 675
            PosTela.Y = 56
            ProPublicas.Resize(TamTela, PosTela, 110, Me, empLimLabel)

            PosTela.X = 14
            PosTela.Y = 83
            ' Third row at Y 83, with eleven labels. It reaches furthest right of all the rows:
            ' percent3Label starts at X 765, 42 units inside the 807 width.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, faturarLabel)
            PosTela.X = 79
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, pc_pgtdpLabel)
            PosTela.X = 145
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, percent2Label)
            PosTela.X = 170
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dspFecLabel)
            PosTela.X = 292
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dt_vencLabel)
            PosTela.X = 394
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dspcarLabel)
            PosTela.X = 493
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, nr_carencLabel)
            PosTela.X = 547
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dspDiaLabel)
            PosTela.X = 603
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, jurosdiaLabel)
            PosTela.X = 689
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, pc_acrescLabel)
            PosTela.X = 765
            PosTela.Y = 83
            ProPublicas.Resize(TamTela, PosTela, 0, Me, percent3Label)

            PosTela.X = 14
            PosTela.Y = 113
            ' Row at Y 113, holding the card label and its text box. CartaoTextBox starts at X
            ' 103, the same column used by several other inputs in the rows below.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, Label5)
            PosTela.X = 103
            PosTela.Y = 113
            ProPublicas.Resize(TamTela, PosTela, 218, Me, CartaoTextBox)
            ' Separator label across almost the whole width: it starts at X 5 and has 790 as its
            ' third argument, and 5 + 790 = 795 falls within the reference width of 807.
            PosTela.X = 5
            PosTela.Y = 145
            ProPublicas.Resize(TamTela, PosTela, 790, Me, VMeioLabel)

            PosTela.X = 14
            PosTela.Y = 158
            ' The dependent row puts its captions at Y 158 and its text box at Y 155. The 3-unit
            ' offset between caption and input recurs in later rows, for example 213 against 210.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dispDpnLabel)
            PosTela.X = 128
            PosTela.Y = 155
            ProPublicas.Resize(TamTela, PosTela, 300, Me, dependTextBox)
            PosTela.X = 440
            PosTela.Y = 158
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dpnDebitoLabel)
            PosTela.X = 502
            PosTela.Y = 158
            ProPublicas.Resize(TamTela, PosTela, 110, Me, funDebLabel)
            PosTela.X = 624
            PosTela.Y = 158
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dpnSldLabel)
            PosTela.X = 675
            PosTela.Y = 157
            ' This value label uses Y 157 instead of the 158 used by the other captions in the
            ' row.
            ProPublicas.Resize(TamTela, PosTela, 110, Me, funSldLabel)

            ' Second full-width separator, at Y 191. It has the same X and the same 790 argument
            ' as VMeioLabel.
            PosTela.X = 5
            PosTela.Y = 191
            ProPublicas.Resize(TamTela, PosTela, 790, Me, VMeioFimLabel)

            PosTela.X = 14
            PosTela.Y = 213
            ProPublicas.Resize(TamTela, PosTela, 0, Me, cpfCnpjLabel)
            PosTela.X = 103
            PosTela.Y = 210
            ProPublicas.Resize(TamTela, PosTela, 232, Me, nr_cfcpfTextBox)
            PosTela.X = 349
            PosTela.Y = 213
            ProPublicas.Resize(TamTela, PosTela, 0, Me, telefoneLabel)
            PosTela.X = 444
            PosTela.Y = 210
            ' The DDD text box gets 0 for the third argument, unlike the phone and CEP boxes
            ' beside it (96 and 123).
            ProPublicas.Resize(TamTela, PosTela, 0, Me, nr_DDDTextBox)
            PosTela.X = 493
            PosTela.Y = 210
            ProPublicas.Resize(TamTela, PosTela, 96, Me, nr_foneTextBox)
            PosTela.X = 613
            PosTela.Y = 213
            ProPublicas.Resize(TamTela, PosTela, 0, Me, cepLabel)
            PosTela.X = 662
            PosTela.Y = 210
            ProPublicas.Resize(TamTela, PosTela, 123, Me, nr_cepTextBox)

            PosTela.X = 14
            PosTela.Y = 253
            ' Address row: street, number and complement alternate between a label and an input.
            ' The number box has the smallest nonzero argument in the form, 55.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, enderecoLabel)
            PosTela.X = 106
            PosTela.Y = 250
            ProPublicas.Resize(TamTela, PosTela, 338, Me, ds_endTextBox)
            PosTela.X = 447
            PosTela.Y = 253
            ProPublicas.Resize(TamTela, PosTela, 0, Me, Label1)
            PosTela.X = 476
            PosTela.Y = 250
            ProPublicas.Resize(TamTela, PosTela, 55, Me, nro_imovelTextBox)
            PosTela.X = 534
            PosTela.Y = 253
            ProPublicas.Resize(TamTela, PosTela, 0, Me, complementoLabel)
            PosTela.X = 600
            PosTela.Y = 250
            ProPublicas.Resize(TamTela, PosTela, 185, Me, ds_complTextBox)

            PosTela.X = 14
            PosTela.Y = 292
            ProPublicas.Resize(TamTela, PosTela, 0, Me, bairroLabel)
            PosTela.X = 106
            PosTela.Y = 289
            ProPublicas.Resize(TamTela, PosTela, 163, Me, ds_bairTextBox)
            PosTela.X = 313
            PosTela.Y = 292
            ProPublicas.Resize(TamTela, PosTela, 0, Me, cidadeLabel)
            PosTela.X = 383
            PosTela.Y = 289
            ProPublicas.Resize(TamTela, PosTela, 400, Me, ds_municTextBox)

            PosTela.X = 14
            PosTela.Y = 334
            ' This row is staggered. Its Y values run from 322 (nr_celTextBox) to 346 (dataLabel)
            ' instead of sharing one line.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, estadoLabel)
            PosTela.X = 106
            PosTela.Y = 330
            ProPublicas.Resize(TamTela, PosTela, 204, Me, ufComboBox)
            PosTela.X = 333
            PosTela.Y = 346
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dataLabel)
            PosTela.X = 392
            PosTela.Y = 342
            ' The birth-date masked box gets 0 for the third argument while the other inputs in
            ' this row get nonzero values.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, dt_nscMaskedTextBox)
            PosTela.X = 494
            PosTela.Y = 327
            ProPublicas.Resize(TamTela, PosTela, 0, Me, celularLabel)
            PosTela.X = 563
            PosTela.Y = 322
            ProPublicas.Resize(TamTela, PosTela, 222, Me, nr_celTextBox)

            PosTela.X = 18
            PosTela.Y = 364
            ' The check box starts at X 18, four units right of the usual left margin of 14.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, MilhagemCheckBox)
            PosTela.X = 123
            PosTela.Y = 365
            ProPublicas.Resize(TamTela, PosTela, 0, Me, Label3)
            PosTela.X = 183
            PosTela.Y = 362
            ProPublicas.Resize(TamTela, PosTela, 126, Me, SexoComboBox)
            PosTela.X = 499
            PosTela.Y = 359
            ProPublicas.Resize(TamTela, PosTela, 0, Me, faxLabel)
            PosTela.X = 563
            PosTela.Y = 356
            ProPublicas.Resize(TamTela, PosTela, 222, Me, nr_faxTextBox)

            PosTela.X = 14
            PosTela.Y = 397
            ' Group and contact row. It ends with the contact type combo at X 657, the same X used
            ' by the sector combo in the last row.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, grupoLabel)
            PosTela.X = 106
            PosTela.Y = 393
            ProPublicas.Resize(TamTela, PosTela, 203, Me, grupoComboBox)
            PosTela.X = 315
            PosTela.Y = 396
            ProPublicas.Resize(TamTela, PosTela, 0, Me, contatoLabel)
            PosTela.X = 441
            PosTela.Y = 392
            ProPublicas.Resize(TamTela, PosTela, 167, Me, contatoTextBox)
            PosTela.X = 611
            PosTela.Y = 396
            ProPublicas.Resize(TamTela, PosTela, 0, Me, Label2)
            PosTela.X = 657
            PosTela.Y = 392
            ProPublicas.Resize(TamTela, PosTela, 126, Me, tpContComboBox)

            PosTela.X = 14
            PosTela.Y = 438
            ' Last row, at Y 438 for captions and Y 434 or 435 for inputs. It is the lowest point
            ' placed, 146 units above the bottom of the 584 reference height.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, inscr_estLabel)
            PosTela.X = 106
            PosTela.Y = 435
            ProPublicas.Resize(TamTela, PosTela, 151, Me, nr_doc2TextBox)
            PosTela.X = 260
            PosTela.Y = 438
            ProPublicas.Resize(TamTela, PosTela, 0, Me, docLabel)
            PosTela.X = 308
            PosTela.Y = 435
            ProPublicas.Resize(TamTela, PosTela, 151, Me, nr_docTextBox)
            PosTela.X = 461
            PosTela.Y = 438
            ProPublicas.Resize(TamTela, PosTela, 0, Me, tipoLabel)
            PosTela.X = 506
            PosTela.Y = 434
            ' The document type combo gets 0 for the third argument, while the sector combo in the
            ' same row gets 126.
            ProPublicas.Resize(TamTela, PosTela, 0, Me, tpDocComboBox)
            PosTela.X = 603
            PosTela.Y = 438
            ProPublicas.Resize(TamTela, PosTela, 0, Me, setorLabel)
            PosTela.X = 657
            PosTela.Y = 434
            ProPublicas.Resize(TamTela, PosTela, 126, Me, setorComboBox)
        Catch ex As Exception
            ' Shows the message with the form as owner. The message repeats on each later Resize
            ' event that hits the same error.
            MessageBox.Show(Me, ex.Message, "Erro FormCli005_Resize", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
