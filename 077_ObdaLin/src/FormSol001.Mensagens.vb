' Routes status text from worker threads to the form's labels and warning box, and coordinates the
' background threads the form owns. The message methods re-enter themselves through Invoke when
' called off the UI thread, so workers can call them directly. PauseResumeStopOutrasTH talks to
' the eCommerce worker through shared static flags and to the integration worker through its
' status field. In both cases it spins on DoEvents until the worker acknowledges. Reinicia and the
' timer tick rebuild _thGeral and _thVerifica when they are restarted or have died.
Imports System.Drawing.Printing

Imports Almevik
Imports Conexao
Imports Conexao.ADO
Imports Conexao.ADOSeven
Imports Conexao.ADOSeven.ExtensionMethods
Imports Conexao.Solucao
Imports Conexao.Solucao.BancoComum


Partial Public Class FormSol001
  Inherits System.Windows.Forms.Form

#Region "Classes"

#End Region

#Region "Metodos"

  ''' <summary>
  ''' Off the UI thread, this re-invokes itself synchronously through a delegate carrying all three
  ''' arguments. bAviso wins over bTranf: warnings are appended to the warning box with a CRLF,
  ''' while the two labels are overwritten. ThreadAbortException is swallowed so an aborted caller
  ''' ends quietly.
  ''' </summary>
  Private Sub Mensagem(ByVal smsg As String, Optional ByVal bAviso As Boolean = False, Optional ByVal bTranf As Boolean = False)
    Dim del As _MSG = Nothing
    Try
      If Me.InvokeRequired Then
        del = New _MSG(AddressOf Mensagem)
        Me.Invoke(del, New Object() {smsg, bAviso, bTranf})
      Else

        If bAviso Then
          AvisoTextBox.Text &= smsg & vbCrLf
          AvisoTextBox.Refresh()
          ' Pumping messages here lets each appended warning paint even while the UI thread is
          ' busy in a polling loop.
          Application.DoEvents()
        ElseIf bTranf Then
          TransfLabel.Text = smsg
          TransfLabel.Refresh()
        Else
          DbfLabel.Text = smsg
          DbfLabel.Refresh()
        End If
        Me.Refresh()
      End If

    Catch ex As Threading.ThreadAbortException
    Catch excThread As Exception
      MessageBox.Show(Me, excThread.Message, "Erro Mensagem", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Follows the same marshalling pattern as Mensagem, but always overwrites LabelOutros.
  ''' </summary>
  Private Sub MensagemOutros(ByVal smsg As String)
    Dim del As _MSGOutros = Nothing
    Try
      If Me.InvokeRequired Then
        del = New _MSGOutros(AddressOf MensagemOutros)
        Me.Invoke(del, New Object() {smsg})
      Else
        LabelOutros.Text = smsg
        LabelOutros.Refresh()

        Me.Refresh()
      End If

    Catch ex As Threading.ThreadAbortException
    Catch excThread As Exception
      MessageBox.Show(Me, excThread.Message, "Erro MensagemOutros", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  ''' <summary>
  ''' Errors, and everything while eCommerce debug is on, are appended to the warning box. Other
  ''' text is flattened to one line for the label: LF becomes a space and CR is dropped, so "a" CR
  ''' LF "b" shows as "a b".
  ''' </summary>
  Private Sub onEventDisplay(ByVal sTexto As String, ByVal bErro As Boolean)
    If bErro OrElse _oeCommerce._bDebugDSV Then
      Mensagem(sTexto, True, False)
    Else
      MensagemOutros(If(_oeCommerce._bDebugDSV, sTexto, sTexto.Replace(ControlChars.Lf, " ").Replace(ControlChars.Cr, "")))
    End If
  End Sub

  ''' <summary>
  ''' With the integration debug flag set, non-error text keeps its line breaks. Any failure is
  ''' rethrown with this method's name prepended.
  ''' </summary>
  Private Sub onEventDisplayIntegracoes(ByVal sTexto As String, ByVal bErro As Boolean)
    Try

      If bErro Then
        Mensagem(sTexto, bErro, False)
      Else
        MensagemOutros(If(_oIntegracoes.bDebugDSV, sTexto, sTexto.Replace(ControlChars.Lf, " ").Replace(ControlChars.Cr, "")))
      End If

    Catch ex As Exception
      Throw New Exception("Erro onEventDisplayIntegracoes" & ControlChars.NewLine & ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' sState is "A" abort, "P" pause, "R" resume, "S" stop, and any other value clears the requests.
  ''' Each worker is handled only when both its object and its thread exist. The eCommerce loops
  ''' have no timeout and wait until its status reaches AtZero or TerminateZero.
  ''' </summary>
  Private Sub PauseResumeStopOutrasTH(ByVal sState As String)
    If _oeCommerce IsNot Nothing AndAlso _theCommerce IsNot Nothing Then
      Select Case sState
        Case "A"
          _theCommerce.Abort()
        Case "P"
          ' Executa um loop até que o outro thread tenha alcançado um estado AtZero ou TerminandoZero.
          clseCommerce.eCommerce.bSuspend = True
          While _oeCommerce._tsStatus <> clseCommerce.eCommerce.ThreadStatus.AtZero AndAlso _oeCommerce._tsStatus <> clseCommerce.eCommerce.ThreadStatus.TerminateZero
            '  Outros fazendo 
            Application.DoEvents()
          End While
        Case "R"
          clseCommerce.eCommerce.bSuspend = False
        Case "S"
          clseCommerce.eCommerce.bSuspend = True
          clseCommerce.eCommerce.bTerminar = True
          While _oeCommerce._tsStatus <> clseCommerce.eCommerce.ThreadStatus.AtZero AndAlso _oeCommerce._tsStatus <> clseCommerce.eCommerce.ThreadStatus.TerminateZero
            '  Outros fazendo 
            Application.DoEvents()
          End While
        Case Else
          clseCommerce.eCommerce.bSuspend = False
          clseCommerce.eCommerce.bTerminar = False
      End Select
    End If

    If _oIntegracoes IsNot Nothing AndAlso _thIntegracoes IsNot Nothing Then
      Select Case sState
        Case "A"
        ' Abort does nothing to the integration worker.
        Case "P"
          _oIntegracoes.tsStatus = Integracao.ClassIntegracoes.ThreadStatus.SolicitaSuspenderIntegracao
          'Executa um loop até que o outro thread tenha alcançado um estado Suspended.
          While _oIntegracoes.tsStatus <> Integracao.ClassIntegracoes.ThreadStatus.JaSuspendeuIntegracao
            ' A status at or above InicioIntegracao leaves the whole method, not just the loop.
            If _oIntegracoes.tsStatus >= Integracao.ClassIntegracoes.ThreadStatus.InicioIntegracao Then
              Exit Sub
            End If
            Application.DoEvents()
            ' If the worker reports it revived, the pause request is re-issued so the handshake
            ' still ends suspended.
            If _oIntegracoes.tsStatus = Integracao.ClassIntegracoes.ThreadStatus.ReviveuIntegracao Then
              _oIntegracoes.tsStatus = Integracao.ClassIntegracoes.ThreadStatus.SolicitaSuspenderIntegracao
            End If
          End While
        Case "R"
          ' Resume is requested by resetting the status to AtZero, then waiting for the worker to
          ' answer ReviveuIntegracao.
          _oIntegracoes.tsStatus = Integracao.ClassIntegracoes.ThreadStatus.AtZero

          While _oIntegracoes.tsStatus <> Integracao.ClassIntegracoes.ThreadStatus.ReviveuIntegracao
            If _oIntegracoes.tsStatus >= Integracao.ClassIntegracoes.ThreadStatus.InicioIntegracao Then
              Exit Sub
            End If
            Application.DoEvents()
          End While
        Case "S"
          _oIntegracoes.tsStatus = Integracao.ClassIntegracoes.ThreadStatus.SolicitaTerminarIntegracao

          While _oIntegracoes.tsStatus <> Integracao.ClassIntegracoes.ThreadStatus.FimIntegracao
            If _oIntegracoes.tsStatus >= Integracao.ClassIntegracoes.ThreadStatus.InicioIntegracao Then
              Exit Sub
            End If
            Application.DoEvents()
          End While
        Case Else
          _oIntegracoes.tsStatus = Integracao.ClassIntegracoes.ThreadStatus.AtZero
      End Select
    End If
  End Sub

  ''' <summary>
  ''' The timer is stopped for the whole restart and re-enabled in Finally even on failure. Abort
  ''' errors are ignored so a dead thread does not block the restart.
  ''' </summary>
  Private Sub Reinicia()
    Try
      Timer1.Enabled = False
      Try
        PauseResumeStopOutrasTH("P")

        ' This sits in the same Try as the pause, so an exception from the pause skips this abort.
        If _thGeral.IsAlive Then
          _thGeral.Abort()
        End If
        System.Threading.Thread.Sleep(100)
      Catch ex As Exception
      End Try

      Try
        If _thVerifica.IsAlive Then
          _thVerifica.Abort()
        End If
        System.Threading.Thread.Sleep(100)
      Catch ex As Exception
      End Try

      ' The first call resets the default label and the second resets the transfer label.
      Mensagem("Reiniciando", False, False)
      Mensagem("Reiniciando", False, True)
      _dateAtuAlt = Nothing
      _thGeral = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Geral))
      ' As background threads they do not keep the process alive once the form closes.
      _thGeral.IsBackground = True
      _thGeral.Start()

      _thVerifica = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Verificar))
      _thVerifica.IsBackground = True
      _thVerifica.Start()

    Catch ex As Threading.ThreadAbortException
    Catch exc As Exception
      Throw New Exception("Erro Reinicia" & vbCrLf & exc.Message)
    Finally
      Timer1.Enabled = True
    End Try
  End Sub

  ''' <summary>
  ''' iCampo 1 or 2 picks the query; any other value reuses whatever CommandText the shared command
  ''' already holds. The result is the ACESSO column of the first row. It is empty when the read
  ''' fails, returns no rows, or throws.
  ''' </summary>
  Private Function RetornaAutorizacao(ByVal sCodLoja As String, ByVal sCodUsuario As String, ByVal iCampo As Integer) As String
    Try
      'LOJAS / USUARIOS DO SISTEMA / LOJAS_GRUPOS / GRUPOS 
      Dim daT1 As New DataTable

      Select Case iCampo
        Case 1
          _oComandoOnline.CommandText = CommandSql.Autori1
        Case 2
          _oComandoOnline.CommandText = CommandSql.Autori2
      End Select

      With _oComandoOnline.Parameters
        ' Clearing is required because _oComandoOnline is shared, and earlier parameters would
        ' otherwise remain.
        .Clear()
        .AddWithValue("@CODLOJA", sCodLoja)
        .AddWithValue("@CODUSUARIOSISTEMA", sCodUsuario)
      End With

      If _oAdo.GenericReadSql(daT1, _oComandoOnline, "Autori", Nothing, True) AndAlso daT1.Rows.Count > 0 Then
        ' A DBNull here makes CStr throw, which is reported below and yields an empty string.
        Return CStr(daT1.Rows.Item(0)("ACESSO"))
      Else
        Return String.Empty
      End If
    Catch ex As Threading.ThreadAbortException
      Return String.Empty
    Catch exc As Exception
      Mensagem("RetornaAutorizacao" & vbCrLf & exc.Message, True, False)
      Return String.Empty
    End Try

  End Function

  ''' <summary>
  ''' The timer stays disabled while the tick runs so ticks cannot overlap, and dead worker threads
  ''' are recreated.
  ''' </summary>
  Private Sub Timer1_Tick(sender As Object, e As EventArgs)
    Try
      Timer1.Enabled = False

      _bMesmoBco = ProPublicas.VerBancos()

      If Not _thGeral.IsAlive Then
        _thGeral = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Geral))

        _thGeral.IsBackground = True
        _thGeral.Start()
      End If

      If Not _thVerifica.IsAlive Then
        _thVerifica = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf Verificar))
        _thVerifica.IsBackground = True
        _thVerifica.Start()
      End If

      If _bMesmoBco Then
        _bFechamento = True
        _bSenha = True
      End If

    Catch ex As Threading.ThreadAbortException
    Catch exc As Exception
      Mensagem("Timer_Tick" & vbCrLf & exc.Message, True, False)
    Finally
      ' When VerBancos reported true, the form closes instead of re-arming the timer. If VerBancos
      ' itself threw, the previous _bMesmoBco decides.
      If Not _bMesmoBco Then
        Timer1.Enabled = True
      Else
        Me.Close()
      End If
    End Try
  End Sub
#End Region

End Class
