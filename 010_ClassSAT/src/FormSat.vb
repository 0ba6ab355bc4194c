' Runs one SAT fiscal operation as a modal dialog that talks to the SAT service by exchanging
' files. On load it reads INI settings for the request folder, the response folder and the local
' printer, and builds the single exchange file name "intpos." plus the zero-padded terminal
' number. It also removes any leftover request or response for that name. When the form is shown,
' GerarSat assembles a pipe-delimited request from numbered records (Linha00 to Linha91), logs it,
' and writes it to the request folder unless the operation is log-only. LerRetorno then polls for
' the response, LerArquivo parses it into the public structures, a sale is stored and printed
' locally, and Mensagem shows the outcome and closes the form in the success cases. Callers fill
' the public fields before showing the form and read _bRealizou, _bImprimiu, _bEmitiuSAT and
' _strRetornoSat afterwards.
Imports System.IO
Imports System.IO.StringWriter
Imports clsSATImprime
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports System.Text

Imports Auxiliares
Imports Auxiliares.Publicas
Public Class FormSat
  Inherits System.Windows.Forms.Form

#Region "VARIAVEIS"
    ''' <summary>
    ''' Final outcome of the operation. FechaTexto and LerRetorno set it, and Mensagem reads it to
    ''' choose the label colour, the default message and whether to close the form on its own.
    ''' </summary>
    Public _bRealizou As Boolean = False
    ''' <summary>
    ''' Starts True in FormSat_Load. A failed local print lowers it, and so does response record 80
    ''' when it is not "1". While it is False, Mensagem appends sMsgImp to the label.
    ''' </summary>
    Public _bImprimiu As Boolean = False
    ''' <summary>
    ''' Set only by LerArquivo. It is True only when the operation is EnviarDadosVenda and the
    ''' response was judged successful. Mensagem uses it to close the form after a sale.
    ''' </summary>
    Public _bEmitiuSAT As Boolean = False
    ''' <summary>
    ''' Selects the log header, the request records GerarSat builds, whether the run is log-only,
    ''' and how printing and closing behave.
    ''' </summary>
    Public _eTipoOpe As ClassSAT.SAT.TipoSat
    ''' <summary>
    ''' LerRetorno replaces it with a new instance before parsing. ImpressaoLocal later takes the
    ''' access key from it to build the XML file name, and Mensagem shows its messages.
    ''' </summary>
    Public _strRetornoSat As ClassSAT.SAT.RetornoSat
    ''' <summary>
    ''' The terminal number names both the exchange file and the daily log. The port settings go
    ''' into record 17 and to the local printer.
    ''' </summary>
    Public _strImpressora As ClassSAT.SAT.ImpressoraSat
    ''' <summary>
    ''' GerarSat sorts this list by dValor and stores the sorted list back here before record 14 is
    ''' written.
    ''' </summary>
    Public _strPgt As List(Of ClassSAT.SAT.PagamentoSat)
    Public _strProduto As List(Of ClassSAT.SAT.ProdutoSat)
    ''' <summary>
    ''' Besides feeding records 00, 02, 12, 15 and 16, its sNroVda decides in LerRetorno whether the
    ''' response is stored in the database and printed.
    ''' </summary>
    Public _strVenda As ClassSAT.SAT.VendaSat
    ''' <summary>
    ''' Each element becomes one record 82 for TextoLivre and TextoSangria, and the same array is
    ''' handed to the local printer. GerarSat reads its Length, so it has to be set for those
    ''' operations.
    ''' </summary>
    Public _sTextoLivre() As String

    ''' <summary>
    ''' Becomes True once a response file is found or the operation finishes. After that, Escape no
    ''' longer asks to abandon the wait.
    ''' </summary>
    Private _bEncontrado As Boolean = False
    ''' <summary>
    ''' True only with local printing and a drawer, free-text or sangria operation. In that case the
    ''' request is only logged, never written, and FormSat_Shown prints locally instead of waiting
    ''' for a response.
    ''' </summary>
    Private _bOnlyLog As Boolean = False
    ''' <summary>
    ''' Raised by the Escape handler and polled by the wait loop in LerRetorno, which then asks
    ''' whether to keep waiting.
    ''' </summary>
    Private bESC As Boolean
    ''' <summary>
    ''' Guards FormSat_Shown so the send-and-wait flow starts at most once.
    ''' </summary>
    Private bShow As Boolean
    Private _sPathEnv As String = New String(String.Empty)
    Private _sOndeimp As String = New String(String.Empty)
    ''' <summary>
    ''' Cutter setting for the local printer, taken from field 4 of the printer INI entry. It
    ''' defaults to "1" and is converted with CInt in ImpressaoLocal, so it must hold an integer.
    ''' </summary>
    Private _sAcionarGuilhotina As String = New String(String.Empty)
    Private _sImpressora As String = New String(String.Empty)
    Private _sPathResp As String = New String(String.Empty)
    ''' <summary>
    ''' One name, such as intpos.005, used in both the request folder and the response folder. This
    ''' pairs each request with its response for a terminal.
    ''' </summary>
    Private _sArq As String = New String(String.Empty)
    Private _sDadosAdicionaisCfg As String = New String(String.Empty)
    ''' <summary>
    ''' Start of the current wait. Escape is honoured only 30 seconds after this moment, and
    ''' choosing to retry resets it.
    ''' </summary>
    Private _dtInicio As Date
    ''' <summary>
    ''' Shared command whose Connection is passed to VerDadosInicial and Registra_Ocor.
    ''' BuscaCodMunic and BuscaCodUF overwrite its CommandText on every lookup.
    ''' </summary>
    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _sIniIntG As String
    Private _sIniIntGL As String

    ''' <summary>
    ''' Selectors for CriaLog's header format. Any other value, such as "_", writes a timestamp
    ''' followed by the raw text.
    ''' </summary>
    Public Const sEnvio As String = "E"
    Public Const sResposta As String = "R"
    Public Const sRetImpressora As String = "I"
#End Region

  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowIcon = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "SAT"
        ' Locks the minimum size to the designer size. Mensagem later enlarges both the size and
        ' the minimum to 560 x 272 when there is detail text to show.
        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
        ' Tell the program to not show the window in the taskbar
        Me.ShowInTaskbar = False
  End Sub

  Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
    Get
      'Desabilitar o Botão Fechar da Barra de Titulo
      Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
      ' The value is ORed into the base class style so the existing window class bits are kept.
      ' With no close box, the form is closed from code through Sair.
      cp.ClassStyle = cp.ClassStyle Or &H200
      Return cp
    End Get
  End Property

  Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click

    Try
      ' The button is disabled while Sair runs, so repeated clicks cannot start a second close,
      ' and is re-enabled afterwards.
      If OkButton.Enabled = True Then
        OkButton.Enabled = False
        Sair()
        OkButton.Enabled = True
      End If
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro OkButton_Click", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
    End Try

  End Sub

    '*----------------------------------------------------------------------------*
    '* Função    : BuscaCodMunic                                                  *
    '* Objetivo  : Busca o codigo do Municipio com base no Ibge                   *
    '*                                                                            *
    '* Parametros: sUF -> UF                                                      *
    '*             sDscMunicipio  -> Descricao Municipio                          *
    '*                                                                            *
    '* Retorno   : COD_MUNICIPIO                                                  *
    '*                                                                            *
    '*----------------------------------------------------------------------------*
    Private Function BuscaCodMunic(ByVal sUF As String, ByVal sDscMunicipio As String) As String

        ' Looks up the municipality code for a UF and municipality name in TB_CEP. The query text
        ' comes from StringConexao.PesquisaIbge. It returns COD_MUNICIPIO from the first row, or
        ' an empty string when the read fails or finds no rows. Exceptions are rethrown with the
        ' function name prefixed.
        Dim xdtTable As New DataTable
        Dim ldados As New ADOSeven.GenericSql
        Dim sRet As String = String.Empty
        Try
            _oComando.CommandText = StringConexao.PesquisaIbge(sUF, sDscMunicipio)
            ' Parameters from a previous use of the shared command are cleared so they are not
            ' sent with this query.
            _oComando.Parameters.Clear()
            If ldados.GenericReadSql(xdtTable, _oComando, "TB_CEP") Then
                If xdtTable.Rows.Count > 0 Then
                    sRet = xdtTable.Rows(0).Item("COD_MUNICIPIO").ToString
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro BuscaCodMunic - " & vbNewLine & ex.Message)
        End Try

        Return sRet

    End Function

    '*----------------------------------------------------------------------------*
    '* Função    : BuscaCodUF                                                     *
    '* Objetivo  : Busca codigo da UF com base na sigla recebida                  *
    '*                                                                            *
    '* Parametros: sUF -> Sigla UF                                                *
    '*                                                                            *
    '* Retorno   : COD_UF                                                         *
    '*                                                                            *
    '*----------------------------------------------------------------------------*
    Private Function BuscaCodUF(ByVal sUF As String) As String
        ' Returns COD_UF from the first TB_UF row matching the state abbreviation, or an empty
        ' string when nothing is read. Linha01 uses it as the fallback for the "DSV DS UF"
        ' setting.
        Dim xdtTable As New DataTable
        Dim ldados As New ADOSeven.GenericSql
        Dim sRet As String = String.Empty
        Try
            _oComando.CommandText = StringConexao.UF(sUF)
            _oComando.Parameters.Clear()
            If ldados.GenericReadSql(xdtTable, _oComando, "TB_UF") Then
                If xdtTable.Rows.Count > 0 Then
                    sRet = xdtTable.Rows(0).Item("COD_UF").ToString
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro BuscaCodUF - " & vbNewLine & ex.Message)
        End Try
        Return sRet
    End Function

  '*-------------------------------------------------------------*
  '* Função    : CriaLog                                         *
  '* Objetivo  : Formatar e gravar o log enviado TEF Server e    *
  '*             Resposta                                        *
  '*                                                             *
  '* Parametros: txtLog        -> txt para ser gravado           *
  '*             sTipo         -> E-Envio / R-Resposta           *
  '*                                                             *
  '* Retorno   : Nenhum                                          *
  '*-------------------------------------------------------------*
  Private Sub CriaLog(ByRef stxtLog As String, ByVal sTipo As String)
    ' Appends a formatted entry to a daily log file in LOGSAT under the current directory. On
    ' success it clears the caller's ByRef text, so a buffer that is logged again later holds only
    ' what was added since. Any error is swallowed: logging never interrupts the SAT flow, and on
    ' failure the caller's text is left as it was.
    Dim sLogDir As String = New String(String.Empty)
    Dim sTxt As String = New String(String.Empty)
    Dim sNome As String = New String(String.Empty)
    Dim sDtaCT As String = New String(String.Empty)
    Dim sw As IO.StreamWriter = Nothing

    Try
      sLogDir = IO.Directory.GetCurrentDirectory & "\LOGSAT\"
      If Not IO.Directory.Exists(sLogDir) Then
        IO.Directory.CreateDirectory(sLogDir)
      End If
      ' The file name is the date from DToS plus the terminal padded to three digits. Terminal "7"
      ' gives a name ending in ".007", so each terminal has its own file per day.
      sNome = objDATA.DToS(Now) & "." & objSTR.PadL(_strImpressora.sTerminal, 3, "0"c)

      sDtaCT = objDATA.DToCT(Now)

      Mensagem("Gravando Log", False)

      Select Case sTipo
        Case sEnvio
          ' The request header depends on the operation. Drawer, sale, free text and sangria have
          ' their own tags, and every other operation, such as AtivarSAT, falls into Case Else.
          Select Case _eTipoOpe
            Case ClassSAT.SAT.TipoSat.AcionarGaveta
              sTxt = "(I) - GVA= / SAT" & vbNewLine
            Case ClassSAT.SAT.TipoSat.EnviarDadosVenda
              sTxt = "(I) - VDA= / SAT" & vbNewLine
            Case ClassSAT.SAT.TipoSat.TextoLivre
              sTxt = "(I) - ITX=VPZ= / SAT" & vbNewLine
            Case ClassSAT.SAT.TipoSat.TextoSangria
              sTxt = "(I) - ITX=SAN= / SAT" & vbNewLine
            Case Else
              sTxt = "(I) - ECG= / SAT" & vbNewLine
          End Select

          sTxt = sTxt & "AC-ENVIOU(" & sDtaCT & "): " & _sPathEnv & _sArq & vbNewLine
          sTxt = sTxt & stxtLog.Trim & vbNewLine

        Case sResposta
          sTxt = "SAT-ENVIOU(" & sDtaCT & "): " & _sPathResp & _sArq & vbNewLine
          sTxt = sTxt & stxtLog.Trim & vbNewLine
          sTxt = sTxt & "(F) - OK" & vbNewLine

        Case sRetImpressora
          sTxt = "RET-IMPRESSORA LOCAL(" & sDtaCT & "): " & _sPathResp & _sArq & vbNewLine
          sTxt = sTxt & stxtLog.Trim & vbNewLine
          sTxt = sTxt & "(F) - OK" & vbNewLine
        Case Else
          sTxt = Now.ToString("dd/MM/yyyy HH:mm:ss") & vbNewLine & stxtLog
      End Select

      ' The append flag is True only when the file already exists, so the first entry of the day
      ' creates the file and later entries are added to it.
      sw = New IO.StreamWriter(sLogDir & sNome, IO.File.Exists(sLogDir & sNome))
      sw.WriteLine(sTxt.ToString())
      sw.Close()
      sw = Nothing
      stxtLog = String.Empty
    Catch ex As Exception
      'ignora
    Finally
      If sw IsNot Nothing Then
        sw.Close()
      End If
    End Try
  End Sub

  '*---------------------------------------------------*
  '* Função    : FechaTexto                            *
  '* Objetivo  : Fechar Form de Impressao de Texto     *
  '*                                                   *
  '* Parametros: bRealizou -> Impressao Realizada      *
  '* Retorno   : nenhum                                *
  '*---------------------------------------------------*
  Public Delegate Sub _dlFecha(ByVal bRealizou As Boolean, ByVal sLog As String)

  ''' <summary>
  ''' Final step for a print-only operation. When called off the UI thread, it re-invokes itself
  ''' through Invoke with the same arguments. On the UI thread it logs the text and then either
  ''' closes the form on success or shows the message with the OK button.
  ''' </summary>
  Private Sub FechaTexto(ByVal bRealizou As Boolean, ByVal sLog As String)
    Dim d As _dlFecha = Nothing
    Dim sMsg As String

    Try

      If Me.InvokeRequired Then

        d = New _dlFecha(AddressOf FechaTexto)

        Me.Invoke(d, New Object() {bRealizou, sLog})
      Else

        ' The text is copied first because CriaLog clears the ByRef variable it is given, and the
        ' copy is what Mensagem displays on failure.
        sMsg = sLog
        _bRealizou = bRealizou

        CriaLog(sLog, sEnvio)

        If bRealizou Then
          Sair()
        Else
          Mensagem(sMsg, False)

          OkButton.Visible = True
          OkButton.Select()

        End If

      End If

    Catch ex As Exception
      Throw New Exception("Erro FechaTexto - " & vbNewLine & ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Prepares the run before the form is shown. It connects to the local base, reads the debug
  ''' switch, normalises the printer port, and resolves the two INI paths and the request and
  ''' response folders. It then builds the exchange file name, removes leftover files and reads the
  ''' local printer options. Debug text gathered along the way is written in Finally.
  ''' </summary>
  Private Sub FormSat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim sDebug As String = New String(String.Empty)
    Dim sLog As String = New String(String.Empty)
    Dim sRetDir As String = New String(String.Empty)
    Dim lServer As New Conexao.Util.Server
    Dim lbDebug As Boolean = False

    bShow = False
    bESC = False
    _bEmitiuSAT = False
    Try
      _bImprimiu = True ' para testes somente
      ' VerDadosInicial uses the shared command's connection and the store code sCodLoja. When it
      ' reports failure, the user is told and Sair is called.
      Dim bres As Boolean = VerDadosInicial(Nothing, lServer, _oComando.Connection,,, sCodLoja,, False)
      If Not bres Then
        MessageBox.Show(Me, "Não Foi Possível Conectar Com o Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Sair()

      End If

      'Ativar debug
      objINI.VarIni("SAT", "DEBUG", sDebug, IO.Directory.GetCurrentDirectory() & "\ONLINE.ini", "RW")
      ' DEBUG=S in ONLINE.ini makes the Finally block append the folder setup notes to
      ' SATdebug.txt.
      lbDebug = (sDebug.ToUpper.Trim = "S")
      'Verifica Porta Impressora
      If _strImpressora.sPorta IsNot Nothing AndAlso _strImpressora.sPorta.ToString.Trim <> String.Empty Then
        ' Only a non-numeric port is changed, and only the value "U" becomes "USB". Numeric ports
        ' and other text are left unchanged.
        If Not objAUX.TestNumeroInt(_strImpressora.sPorta) Then
          If _strImpressora.sPorta.Trim = "U" Then
            _strImpressora.sPorta = "USB"
          End If
        End If
      End If

      objAUX.GetWindowsDir(sWinDir, "")

      objAUX.AjeitaPath(sWinDir, "\")

      ' _sIniIntG, in the current directory, supplies the XML path for printing. _sIniIntGL, in
      ' the Windows directory, supplies the issuer data for records 00 and 01.
      _sIniIntG = Path.Combine(IO.Directory.GetCurrentDirectory, "ssintg.ini")
      _sIniIntGL = Path.Combine(sWinDir, "ssintgl.ini")

      'Criar pasta de envio se nao existir
      _sPathEnv = "c:\tempsat\Req\"
      objINI.VarIni("SAT", "ENVIO", _sPathEnv, sWinDir & "\7shop.ini", "RW")
      ' The path is normalised with a trailing backslash, which matters because it is concatenated
      ' directly with _sArq everywhere.
      objAUX.AjeitaPath(_sPathEnv, "\")
      Try
        If Not IO.Directory.Exists(_sPathEnv) Then
          IO.Directory.CreateDirectory(_sPathEnv)
        End If
        ' Only DirectoryNotFoundException is handled here and noted in the debug text. Other
        ' errors reach the outer Catch, which shows the error and closes the form.
        sLog &= "Envio" & _sPathEnv & vbNewLine
      Catch ex1 As DirectoryNotFoundException
        sLog &= "Exception - REQ: " & ex1.Message
      End Try

      'Criar pasta de resposta se nao existir
      _sPathResp = "c:\tempsat\Resp\"
      objINI.VarIni("SAT", "RESPOSTA", _sPathResp, sWinDir & "\7shop.ini", "RW")
      objAUX.AjeitaPath(_sPathResp, "\")
      Try
        If Not IO.Directory.Exists(_sPathResp) Then
          IO.Directory.CreateDirectory(_sPathResp)
        End If
        sLog &= "Resposta" & _sPathResp & vbNewLine
      Catch ex1 As DirectoryNotFoundException
        sLog &= "Exception - RESP: " & ex1.Message
      End Try

      sRetDir = String.Empty
      objINI.VarIni("SAT", "Impressora", sRetDir, sWinDir & "\7shop.ini", "RW")
      ' The printer setting is a semicolon list. Field 1 is where to print, field 2 the printer
      ' type name, field 4 the cutter mode and field 5 the additional data setting. For
      ' "LOCAL;name;x;0;2" this gives LOCAL, name, "0" and "2". Field 3 is not read here.
      _sOndeimp = objSTR.RetString(sRetDir, ";", 1).Trim.ToUpper
      _sImpressora = objSTR.RetString(sRetDir, ";", 2).Trim

      ' For terminal "5" the exchange file is intpos.005. It must be set before LimpaPastas, which
      ' uses it together with both folders.
      _sArq = "intpos." & (objSTR.PadL(_strImpressora.sTerminal, 3, "0"c))
      ' Runs at startup so a response left from an earlier run is reported through
      ' VerificaVendaPendente and then deleted before a new request is written.
      LimpaPastas(True)

      If _sOndeimp = "LOCAL" Then
        _sAcionarGuilhotina = objSTR.RetString(sRetDir, ";", 4).Trim
        If _sAcionarGuilhotina = String.Empty Then
          _sAcionarGuilhotina = "1"
        End If
        _sDadosAdicionaisCfg = objSTR.RetString(sRetDir, ";", 5).Trim
        If _sDadosAdicionaisCfg = String.Empty Then
          _sDadosAdicionaisCfg = "1"
        End If

        ' Only under LOCAL printing: the drawer, free text and sangria are printed here rather
        ' than sent to the SAT service.
        If _eTipoOpe = ClassSAT.SAT.TipoSat.AcionarGaveta OrElse _eTipoOpe = ClassSAT.SAT.TipoSat.TextoLivre OrElse _eTipoOpe = ClassSAT.SAT.TipoSat.TextoSangria Then
          _bOnlyLog = True 'Para salvar somente Log, e nao enviar para Online  Gaveta - texto Sangria- texto Livre
        End If
      End If


    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro FormSat_Load", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
      Sair()
    Finally
      ' Runs even after an error, so the debug file still records how far the folder setup got.
      If lbDebug Then
        Dim sw As New IO.StreamWriter(IO.Directory.GetCurrentDirectory & "\SATdebug.txt", IO.File.Exists(IO.Directory.GetCurrentDirectory & "\SATdebug.txt"))
        sw.WriteLine(sLog.ToString())
        sw.Close()
      End If
    End Try

  End Sub

  ''' <summary>
  ''' Starts the operation once the window is visible. GerarSat either returns True or throws. After
  ''' a sent request, LerRetorno waits for and processes the response. In log-only mode the form
  ''' prints locally and finishes through FechaTexto instead.
  ''' </summary>
  Private Sub FormSat_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

    Try
      If bShow = False Then
        bShow = True

        Mensagem("Enviando Solicitação...", False)

        If GerarSat(_bOnlyLog, _eTipoOpe, _strRetornoSat, _strVenda) Then
          If _bOnlyLog = False Then
            _dtInicio = Now

            Mensagem("Comunicando, Aguarde...", False)

            ' Blocks in a polling loop on the UI thread, which stays responsive only through
            ' DoEvents inside LerRetorno.
            LerRetorno()
          Else
            Dim sLog As String = ""

            ImpressaoLocal(sLog, True)

            ' FechaTexto with True logs an empty entry and closes the form.
            FechaTexto(True, "")
            _dtInicio = Now
            Mensagem("Aguarde", False)
          End If
        End If
      End If
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro FormSat_Shown", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
      OkButton.Visible = False
    End Try

  End Sub

  '*--------------------------------------------------------*
  '* Função    : GerarSat                                   *
  '* Objetivo  : Gera Arquivo p/SAT                         *
  '*                                                        *
  '* Parametros: bOnlyLog -> Se Log Apenas                  *
  '*             eTipoOpe -> Tipo de Operação (enumerador)  *
  '*                                                        *
  '* Retorno   : True se o arquivo foi gerado               *
  '*--------------------------------------------------------*
  Private Function GerarSat(ByVal bOnlyLog As Boolean, ByVal eTipoOpe As String, ByVal strRetornoSat As SAT.RetornoSat, ByVal strVenda As SAT.VendaSat) As Boolean
    ' Builds the whole request text. The header prefix "00|" plus the operation name and a pipe is
    ' seeded here and completed by Linha00. sChav carries the sale number for sales and
    ' cancellations, a fixed label for texts, and nothing for other operations.
    Dim sLog As String = New String(String.Empty)
    Dim sPathTemp As String = New String(String.Empty)
    Dim sChav As String = New String(String.Empty)
    Dim sFile As New System.Text.StringBuilder
    Dim sw As StreamWriter = Nothing
    GerarSat = False

    Try
      Mensagem("Enviando Solicitação", False)
      objAUX.GetWindowsTemp(sPathTemp)
      objAUX.AjeitaPath(sPathTemp, "\")

      sLog = "00|"
      Select Case eTipoOpe
        Case ClassSAT.SAT.TipoSat.AtivarSAT
          sLog &= "AtivarSAT|"
        Case ClassSAT.SAT.TipoSat.BloquearSAT
          sLog &= "BloquearSAT|"
        Case ClassSAT.SAT.TipoSat.ConsultarSAT
          sLog &= "ConsultarSAT|"
        Case ClassSAT.SAT.TipoSat.DesbloquearSAT
          sLog &= "DesbloquearSAT|"
        Case ClassSAT.SAT.TipoSat.ExtrairLogs
          sLog &= "ExtrairLogs|"
        Case ClassSAT.SAT.TipoSat.AssociarAssinatura
          sLog &= "AssociarAssinatura|"
        Case ClassSAT.SAT.TipoSat.ConsultarStatusOperacional
          sLog &= "ConsultarStatusOperacional|"
        Case ClassSAT.SAT.TipoSat.ReimprimirComprovante
          sLog &= "ReimprimirComprovante|"
        Case ClassSAT.SAT.TipoSat.AtualizarSoftwareSAT '19/03/2017
          sLog &= "AtualizarSoftwareSAT|"
        Case ClassSAT.SAT.TipoSat.TesteFimAFim
          sLog &= "TesteFimAFim|"
        Case ClassSAT.SAT.TipoSat.CancelarUltimaVenda
          sLog &= "CancelarUltimaVenda|"
          sChav = strVenda.sNroVda.Trim
        Case ClassSAT.SAT.TipoSat.EnviarDadosVenda
          sLog &= "EnviarDadosVenda|"
          sChav = strVenda.sNroVda.Trim
        Case ClassSAT.SAT.TipoSat.TextoSangria
          sLog &= "ITX|"
          sChav = "SAT TEXTO SANGRIA"
        Case ClassSAT.SAT.TipoSat.TextoLivre
          sLog &= "ITX|"
          sChav = "SAT TEXTO VPZ"
        Case ClassSAT.SAT.TipoSat.AcionarGaveta
          sLog &= "GVA|"
      End Select

      ' Record order is always 00, then 01, then the operation-specific records, then 17 and 91 at
      ' the end.
      sFile.Append(Linha00(sChav, sLog))
      sFile.Append(Linha01())
      Select Case eTipoOpe
        Case ClassSAT.SAT.TipoSat.EnviarDadosVenda
          ' Payments go out in ascending dValor order, and the sorted list replaces _strPgt for
          ' later use.
          _strPgt = _strPgt.OrderBy(Function(x) x.dValor).ToList
          sFile.Append(Linha02(strVenda.sCnpj, strVenda.sNome))

          sFile.Append(Linha10(_strProduto))
          sFile.Append(Linha12(strVenda))
          sFile.Append(Linha14(_strPgt))

          sFile.Append(Linha15(strVenda.sValorLei12741))

          sFile.Append(Linha16(strVenda.lsMsgPromocional))
          sFile.Append(Linha21(sPathTemp))

        ' Cancellation and reprint identify the earlier document by the access key, the CNPJ/CPF
        ' and the number from the RetornoSat passed in.
        Case ClassSAT.SAT.TipoSat.CancelarUltimaVenda, ClassSAT.SAT.TipoSat.ReimprimirComprovante
          sFile.Append(Linha20(strRetornoSat.sChAcesso, strRetornoSat.sCdCnpjCpf, strRetornoSat.sNrNum))

        Case ClassSAT.SAT.TipoSat.TextoLivre, ClassSAT.SAT.TipoSat.TextoSangria
          ' An empty record 82 comes first, so two text lines produce three 82 records.
          sFile.Append(Linha82(String.Empty))
          'proximas linhas
          For xx As Integer = 0 To _sTextoLivre.Length() - 1
            sFile.Append(Linha82(_sTextoLivre(xx)))
          Next

      End Select

      sFile.Append(Linha17(_strImpressora))
      sFile.Append(Linha91)

      sLog = sFile.ToString & vbNewLine

      '''Log Envio
      CriaLog(sLog, sEnvio)

      If Not bOnlyLog Then
        ' The single request file is overwritten rather than appended, so the folder only ever
        ' holds the current request.
        sw = New System.IO.StreamWriter(_sPathEnv & _sArq, False)
        sw.WriteLine(sFile.ToString())
        sw.Close()

      End If
      GerarSat = True
    Catch ex As Exception
      Throw New Exception("Erro GerarSat - " & vbNewLine & ex.Message)
    Finally
      If sw IsNot Nothing Then
        sw.Close()
      End If
    End Try

  End Function

  '*------------------------------------------------------*
  '* Função    : ImpressaoLocal                           *
  '* Objetivo  : Imprime arquivo p/SAT Local Gerado       *
  '*                                                      *
  '* Parametros:                                          *
  '*                                                      *
  '* Retorno   : nenhum                                   *
  '*------------------------------------------------------*
  Private Function ImpressaoLocal(ByRef sLog As String, ByVal bTextoLivre As Boolean) As Boolean
    ' Prints through SATImprime when printing is LOCAL and the printer is not NENHUM; otherwise it
    ' returns True. In sale mode it prints the receipt from the XML file. In text mode it opens
    ' the drawer or prints the free text. Failures lower _bImprimiu and, in text mode, the printer
    ' code and message are returned through sLog.
    Dim lSAT As New SATImprime
    Dim sPathTemp As String = New String(String.Empty)
    Dim sFileName As String = New String(String.Empty)
    Dim sChav As String = New String(String.Empty)
    Dim sw As StreamWriter = Nothing
    Dim sLogDir As String = String.Empty
    ImpressaoLocal = False

    Try
      ''''Log do que foi gerado****
      sLogDir = "N"
      If _sOndeimp = "LOCAL" AndAlso _sImpressora.ToUpper() <> "NENHUM" Then
        Mensagem("Efetuando Impressão", False)

        lSAT.Impressora = lSAT.StrToEnumTipoImpressora(_sImpressora)
        ' An unrecognised printer type name maps to TipoSemImpressora, and then nothing is printed
        ' and the function stays False.
        If lSAT.Impressora <> lSAT.TipoSemImpressora Then
          lSAT.Porta = _strImpressora.sPorta
          lSAT.PortaCfg = _strImpressora.sPortaCfg.Replace(";", "")
          lSAT.tpAcionarGuilhotina = CInt(_sAcionarGuilhotina)
          lSAT.DadosAdicionaisCfg = _sDadosAdicionaisCfg

          ' A debug.ini in the current directory can turn on the settings dump (SAT/Debug) and
          ' override the base folder for the XML path (Geral/Path).
          If IO.File.Exists(IO.Directory.GetCurrentDirectory() & "\debug.ini") Then
            objINI.VarIni("SAT", "Debug", sLogDir, IO.Directory.GetCurrentDirectory() & "\debug.ini", "RW")
            objINI.VarIni("Geral", "Path", sPathTemp, IO.Directory.GetCurrentDirectory() & "\debug.ini", "R")
          End If

          If bTextoLivre = False Then
            If sPathTemp.Trim = String.Empty Then
              sPathTemp = IO.Directory.GetCurrentDirectory
            End If
            objAUX.AjeitaPath(sPathTemp, "\")

            lSAT.ChavedeAcesso = _strRetornoSat.sChAcesso

            objINI.VarIni("SAT Geral", "Path XML", sFileName, _sIniIntG, "RW")
            ' A relative setting starting with ".\" is rebased onto the debug.ini path, or onto
            ' the current directory when that is blank.
            sFileName = sFileName.Replace(".\", sPathTemp)
            objAUX.AjeitaPath(sFileName, "\")

            lSAT.QualFuncao = clsSATImprime.Classes.clsPublicas.eQualFuncao.DanfeSAT

            ' The XML name is "AD" for a sale, or "ADC" otherwise, plus the access key in upper
            ' case with "CFE" removed. A key "CFe123" gives AD123.xml or ADC123.xml.
            If _strVenda.sStReg = "V" Then
              sChav = "AD" & _strRetornoSat.sChAcesso.ToUpper.Replace("CFE", "") & ".xml"
              lSAT.XmlTipo = CChar("V")
            Else
              sChav = "ADC" & _strRetornoSat.sChAcesso.ToUpper.Replace("CFE", "") & ".xml"
              lSAT.XmlTipo = CChar("C")
            End If

            lSAT.tpExtrato = "C"
            lSAT.XmlFile = sFileName & sChav
            If Not IO.File.Exists(lSAT.XmlFile) Then
              System.Windows.Forms.MessageBox.Show(Me, "Arquivo Não Localizado no Diretório " & lSAT.XmlFile & " !" & vbNewLine & "Efetue Reimpressão .", "Atenção", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
              ' A missing XML only produces a warning asking for a reprint. The function returns
              ' True, so the caller does not treat it as a print failure.
              ImpressaoLocal = True
              Exit Function
            End If
          Else
            If _eTipoOpe = ClassSAT.SAT.TipoSat.AcionarGaveta Then 'Gaveta
              lSAT.QualFuncao = clsSATImprime.Classes.clsPublicas.eQualFuncao.AcionarGaveta
            Else
              lSAT.asTexto = _sTextoLivre
              lSAT.QualFuncao = clsSATImprime.Classes.clsPublicas.eQualFuncao.TextoLivre
            End If
          End If
          If sLogDir.ToUpper = "S" Then
            ' Writes the printer settings to a fixed text file, replacing any earlier copy, for
            ' inspection.
            If IO.File.Exists("c:\testesat.txt") Then
              IO.File.Delete("c:\testesat.txt")
            End If
            sw = New StreamWriter(New FileStream("c:\testesat.txt", IO.FileMode.OpenOrCreate), System.Text.Encoding.Default)
            sChav = "XmlFile=" & lSAT.XmlFile & vbNewLine & "AcionarGuilhotina=" & lSAT.tpAcionarGuilhotina & vbNewLine & _
               "Porta=" & lSAT.Porta & vbNewLine & "PortaCfg=" & lSAT.PortaCfg & vbNewLine & "Impressora=" & lSAT.Impressora & vbNewLine & _
               "QualFuncao=" & lSAT.QualFuncao.ToString & vbNewLine & vbNewLine & _
               "XmlTipo=" & lSAT.XmlTipo.ToString & vbNewLine & vbNewLine
            sw.WriteLine(sChav)
            sw.Close()

          End If
          ImpressaoLocal = lSAT.ExecutarFuncaoImpressora
          ' Opening the drawer counts as success whatever ExecutarFuncaoImpressora returned.
          If _eTipoOpe = ClassSAT.SAT.TipoSat.AcionarGaveta Then 'Gaveta
            ImpressaoLocal = True
          End If

          If Not ImpressaoLocal Then
            ' In sale mode, a failure with both a code and a message is stored in sMsgImp for
            ' Mensagem to show and logged as a local printer return.
            If bTextoLivre = False AndAlso lSAT.Codigo IsNot Nothing AndAlso lSAT.Codigo <> String.Empty AndAlso lSAT.Mensagem IsNot Nothing AndAlso lSAT.Mensagem <> String.Empty Then
              _strRetornoSat.sMsgImp = lSAT.Codigo & " - " & lSAT.Mensagem
              sLog = sLog & "Codigo: " & lSAT.Codigo & vbNewLine & "Mensagem: " & lSAT.Mensagem & vbNewLine
              CriaLog(sLog, sRetImpressora)
            End If
            _bImprimiu = False
          End If

          If bTextoLivre Then
            ' In text mode the result text is "code - message", or only the message when the code
            ' is empty. For example, code "E1" with message "paper out" gives "E1 - paper out".
            sLog = lSAT.Codigo
            If Not String.IsNullOrEmpty(sLog) Then sLog = sLog & " - "
            sLog = sLog & lSAT.Mensagem
            sLog = sLog.Trim
          End If

        End If
      Else
        ImpressaoLocal = True
      End If
    Catch ex As Exception
      ImpressaoLocal = False

      Throw New Exception("Erro ImpressaoLocal -" & vbNewLine & ex.Message)
    Finally
      If sw IsNot Nothing Then
        sw.Close()
      End If
    End Try
  End Function

  '*---------------------------------------------------------------*
  '* Função    : LerArquivo                                        *
  '* Objetivo  : Ler Arquivo Retorno                               *
  '*                                                               *
  '* Parametros: strVendaRet -> Dados da Tabela TB_FISCAL_SAT_CAB  *
  '*                                                               *
  '* Retorno   : nenhum                                            *
  '*---------------------------------------------------------------*
  Private Function LerArquivo(ByRef strVendaRet As ClassSAT.SAT.VendaSat, ByRef sLog As String, ByRef strRetorno As ClassSAT.SAT.RetornoSat) As Boolean
    ' Parses the response file line by line. The first pipe field of each line is the record code
    ' and field 2 is usually its value, except for record 00. Every line, recognised or not, is
    ' appended to sLog. Success needs record 09 with "1", and an access key whenever a sale number
    ' came back. The file is deleted after a complete read.
    Dim srArq As System.IO.StreamReader = Nothing

    Dim sCpo As String = New String(String.Empty)
    Dim sSlinha As String = New String(String.Empty)

    LerArquivo = False
    Try
      ' The response is read as ISO-8859-1, so accented text in the messages is decoded in that
      ' single-byte encoding.
      srArq = New System.IO.StreamReader(_sPathResp & _sArq, System.Text.Encoding.GetEncoding("ISO-8859-1"))

      Do While Not srArq.EndOfStream
        sSlinha = srArq.ReadLine
        sCpo = objSTR.RetString(sSlinha, "|", 1).Trim
        ' Only the Retorno code is padded to two digits, giving "09". The other codes are compared
        ' as plain numbers such as "30" or "73".
        If sCpo = objSTR.PadL(CamposRetorno.Retorno, 2, "0"c) Then
          If objSTR.RetString(sSlinha, "|", 2) = "1" Then
            LerArquivo = True
          End If

        ElseIf sCpo = "00" Then 'Numero da Venda
          ' In record 00 the sale number sits in field 6, not field 2.
          strVendaRet.sNroVda = objSTR.RetString(sSlinha, "|", 6).Trim

        ElseIf sCpo = CStr(CamposRetorno.Mensagem) Then ' MSG RETORNO
          ' Message records accumulate, one line per record, so several 30 or 32 records build a
          ' multi-line text.
          strRetorno.sMsgRet += objSTR.RetString(sSlinha, "|", 2) & vbNewLine
        ElseIf sCpo = CStr(CamposRetorno.MsgTexto) Then ' MSG RETORNO Texto
          strRetorno.sMsgRetTexto += objSTR.RetString(sSlinha, "|", 2) & vbNewLine
        ElseIf sCpo = CStr(CamposRetorno.CPFCNPJ) Then
          strRetorno.sCdCnpjCpf = objSTR.RetString(sSlinha, "|", 2)
        ElseIf sCpo = CStr(CamposRetorno.NroNcfe) Then
          strRetorno.sNrNum = objSTR.RetString(sSlinha, "|", 2)
        ElseIf sCpo = CStr(CamposRetorno.Chave) Then
          strRetorno.sChAcesso = objSTR.RetString(sSlinha, "|", 2)
        ElseIf sCpo = CStr(CamposRetorno.Maquina) Then
          objSTR.RetString(sSlinha, "|", 2)
        ElseIf sCpo = CStr(CamposRetorno.NroNcfeCancel) Then
          strRetorno.sNrNumCancel = objSTR.RetString(sSlinha, "|", 2)
        ElseIf sCpo = CStr(CamposRetorno.Modelo) Then
          strRetorno.sNrModelo = objSTR.RetString(sSlinha, "|", 2)
        ElseIf sCpo = CStr(CamposRetorno.RetImpressora) Then
          _bImprimiu = (objSTR.RetString(sSlinha, "|", 2) = "1") ' Retorno final da Impressora
        ElseIf sCpo = CStr(CamposRetorno.MsgImpressora) Then
          ' The printer message is kept only when _bImprimiu is already False, which depends on
          ' record 80 appearing before record 81 in the file.
          If Not _bImprimiu Then strRetorno.sMsgImp = objSTR.RetString(sSlinha, "|", 2)
        End If

        sLog = sLog & sSlinha & vbNewLine
      Loop

      ' A sale number with no access key overrides a "1" in record 09 and makes the result a
      ' failure.
      If strVendaRet.sNroVda IsNot Nothing AndAlso strVendaRet.sNroVda.Trim <> String.Empty AndAlso
         (strRetorno.sChAcesso Is Nothing OrElse strRetorno.sChAcesso.Trim = String.Empty) Then
        LerArquivo = False
      End If

      _bEmitiuSAT = If(_eTipoOpe = ClassSAT.SAT.TipoSat.EnviarDadosVenda, LerArquivo, False)

      srArq.Close()
      srArq = Nothing

      ' Deleting the response after parsing leaves the folder empty for the next run.
      IO.File.Delete(_sPathResp & _sArq)

    Catch ex As Exception
      LerArquivo = False
      sLog = sLog & "Exception: " & ex.ToString & vbNewLine
      Throw New Exception("Erro LerArquivo - " & vbNewLine & ex.Message)
    Finally
      If srArq IsNot Nothing Then
        srArq.Close()
      End If
    End Try
  End Function

  '*--------------------------------------------------------------------------------------------------*
  '* Função    : LerRetorno                                                                           *
  '* Objetivo  : Dispara Evento para Ler Retorno de Arquivo Retorno                                   *
  '*                                                                                                  *
  '* Parametros:                                                                                      *
  '*                                                                                                  *
  '* Retorno   : nenhum                                                                               *
  '*--------------------------------------------------------------------------------------------------*
  Private Sub LerRetorno()
    ' Waits for the response file, polling every 200 ms. DoEvents keeps the window painting and
    ' lets the Escape handler raise bESC. On Escape the user can retry, which restarts the
    ' 30-second timer, or abandon, which resets the result, clears the folders and closes the
    ' form. Once the file appears it is parsed, logged, stored and printed as the case requires.
    Dim bExiste As Boolean = False
    Dim sLog As String = New String(String.Empty)
    Dim strVendaRet As New ClassSAT.SAT.VendaSat
    Try
      Mensagem("Aguardando Retorno (SAT) !", False)
      bESC = False
      _dtInicio = Now

      Do Until bExiste

        bExiste = IO.File.Exists(_sPathResp & _sArq)
        If bExiste Then
          Exit Do
        Else
          Threading.Thread.Sleep(200)     ' Pause
          System.Windows.Forms.Application.DoEvents()  'The method allows your application to process any waiting events in the
          'Windows Forms message queue. You can call this method in a loop to ensure that your application remains 
          'responsive to input and paints the user's display while performing a long, processor-intensive task. By 
          'looping while all events are processed, your application can respond to the user's input and paint the
          'screen when required, yet not consume processor cycles when no events need processing.
          If bESC Then
            If MessageBox.Show(Me, "Não foi Possível Consultar SAT !" & vbNewLine & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
              _strRetornoSat = New ClassSAT.SAT.RetornoSat()
              _strRetornoSat.sMsgRet = "Abandonado Pelo Usuario !"
              _strRetornoSat.sMsgRetTexto = String.Empty

              LimpaPastas(False)
              sLog = "*** " & _strRetornoSat.sMsgRet & vbNewLine
              ' The "_" selector logs the abandon notice with a plain timestamp header.
              CriaLog(sLog, "_")
              Exit Do
            Else
              bESC = False
              _dtInicio = Now
            End If
          End If
        End If
      Loop
      If Not bExiste Then
        Sair()
      Else
        _bEncontrado = True
        ' A fresh RetornoSat with empty messages is used so that LerArquivo's appended messages
        ' start from nothing.
        _strRetornoSat = New ClassSAT.SAT.RetornoSat()
        _strRetornoSat.sMsgRet = String.Empty
        _strRetornoSat.sMsgRetTexto = String.Empty
        Mensagem("Lendo Retorno", False)

        _bRealizou = LerArquivo(strVendaRet, sLog, _strRetornoSat) 'Traz as informações para a Mensagem

        If sLog <> String.Empty Then
          sLog &= vbNewLine
          ' CriaLog clears sLog here, so the later log call writes only what ImpressaoLocal adds.
          CriaLog(sLog, sResposta)
        End If

        If _bRealizou AndAlso _strVenda.sNroVda IsNot Nothing AndAlso _strVenda.sNroVda.Trim <> String.Empty Then

          ' A sale response is stored through GravaSatBanco first, and the receipt is printed only
          ' if storing succeeded.
          _bRealizou = ClassSAT.SAT.GravaSatBanco(_strRetornoSat, _strVenda)

          If _bRealizou Then
            ImpressaoLocal(sLog, False)
          End If
        ElseIf _strVenda.sNroVda Is Nothing OrElse _strVenda.sNroVda.Trim() = String.Empty Then
          If _eTipoOpe = ClassSAT.SAT.TipoSat.AcionarGaveta Then
            _bImprimiu = True 'ABRIR GAVETA
            _bRealizou = _bImprimiu
          Else
            _bRealizou = _bImprimiu
          End If
        End If
        'Log 
        If sLog <> String.Empty Then CriaLog(sLog, sResposta)
      End If

    Catch ex As Exception
      Mensagem("Erro LerRetorno - " & ex.Message, bExiste)
    Finally
      ' Runs on every path. When the response was found, bFinalizou True makes Mensagem show the
      ' final result and the OK button, and possibly close the form. This replaces any error text
      ' shown by the Catch.
      Mensagem(String.Empty, bExiste)
    End Try

  End Sub

  '*-----------------------------------------------------------*
  '* Funcao    : Linha00                                       *
  '* Objetivo  : Monta Linha 00 do Arquivo SAT Offline(linha 0)*
  '*                                                           *
  '* Parametros: sChav = chave (id) do xml                     *
  '*           : sAux = tipo da operação ECG, venda, teste     *
  '*           : funçao parâmetros do sat                      *
  '* Retorno   : nenhum                                        *
  '*-----------------------------------------------------------*
  Private Function Linha00(ByVal sParametro As String, ByVal sAux As String) As String

    ' Builds header record 00. Example for a sale number "123", terminal "5" and configured value
    ' S: "00|EnviarDadosVenda| || |123|S|005| |". The value S comes from "DSV CGC SH" in
    ' _sIniIntGL, or the literal fallback when blank. Text operations get a shorter form with only
    ' the label.
    Try

      Linha00 = sAux
      If _eTipoOpe <> ClassSAT.SAT.TipoSat.TextoSangria AndAlso _eTipoOpe <> ClassSAT.SAT.TipoSat.TextoLivre Then ' 11/04 Sangria
        Dim sTmp As String = "11222333000181"
        objINI.VarIni("SAT Geral", "DSV CGC SH", sTmp, _sIniIntGL, "RW")
        If sTmp.Trim = String.Empty Then sTmp = "11222333000181"

        Linha00 &= " || |" & sParametro.Trim & "|"
        Linha00 &= sTmp.Trim & "|"
        Linha00 &= objSTR.PadL(_strImpressora.sTerminal, 3, "0"c) & "| |" & vbNewLine
      Else
        ' For free text this yields "00|ITX| | |SAT TEXTO VPZ| | | | |".
        Linha00 &= " | |" & sParametro.Trim & "| | | | |" & vbNewLine
      End If

    Catch ex As Exception
      Linha00 = String.Empty

      Throw New Exception("Erro Linha00 - " & vbNewLine & ex.Message)
    End Try

  End Function

    '*-----------------------------------------------------------*
    '* Funcao    : Linha01                                       *
    '* Objetivo  :                                               *
    '*                                                           *
    '* Parametros: nenhum                                        *
    '* Retorno   : nenhum                                        *
    '*-----------------------------------------------------------*
    Private Function Linha01() As String
        ' Builds issuer record 01 from the company row drEmpresa. INI entries in _sIniIntGL
        ' override the CNPJ, state registration, municipal registration and both UF fields. A
        ' blank "DSV DS UF" falls back to the code from BuscaCodUF. The municipality code is
        ' looked up on every call through BuscaCodMunic.
        Dim sCnpj As String = New String(String.Empty)
        Dim sIE As String = New String(String.Empty)
        Dim sIM As String = New String(String.Empty)
        Dim sRatISSQN As String = New String(String.Empty)
        Dim sCdUF As String = New String(String.Empty)
        Dim sDsUF As String = New String(String.Empty)

        Try

            objINI.VarIni("SAT Geral", "RatISSQN", sRatISSQN, _sIniIntGL, "RW")
            objINI.VarIni("SAT Geral", "DSV CGC", sCnpj, _sIniIntGL, "R")
            objINI.VarIni("SAT Geral", "DSV IE", sIE, _sIniIntGL, "R")
            objINI.VarIni("SAT Geral", "DSV IM", sIM, _sIniIntGL, "R")
            objINI.VarIni("SAT Geral", "DSV CD UF", sCdUF, _sIniIntGL, "R")
            objINI.VarIni("SAT Geral", "DSV DS UF", sDsUF, _sIniIntGL, "R")
            ' A setting that is blank after trimming is treated as absent and replaced by the
            ' company row value.
            If sCnpj.Trim() = String.Empty Then sCnpj = drEmpresa("NRO_CNPJ").ToString.Trim
            If sIE.Trim() = String.Empty Then sIE = drEmpresa("DSC_INSCRICAO_ESTADUAL").ToString.Trim
            If sCdUF.Trim() = String.Empty Then sCdUF = drEmpresa("UF").ToString.Trim
            If sDsUF.Trim() = String.Empty Then sDsUF = BuscaCodUF(drEmpresa("UF").ToString.Trim)  '06/09/2017

            Linha01 = "01|"
            Linha01 &= sCnpj.Trim & "||"
            Linha01 &= drEmpresa("DSC_RAZAO_SOCIAL").ToString.Trim & "|"
            Linha01 &= drEmpresa("DSC_ENDERECO").ToString.Trim & "-" & drEmpresa("NRO_IMOVEL").ToString.Trim & "||"
            Linha01 &= drEmpresa("DSC_BAIRRO").ToString.Trim & "|"
            Linha01 &= BuscaCodMunic(drEmpresa("UF").ToString.Trim, drEmpresa("DSC_MUNICIPIO").ToString.Trim) & "|" '06/09/2017
            Linha01 &= drEmpresa("DSC_MUNICIPIO").ToString.Trim & "|"
            Linha01 &= sCdUF.Trim & "|"
            Linha01 &= drEmpresa("NRO_CEP").ToString.Trim & "|"
            Linha01 &= sIE.Trim & "|"
            Linha01 &= drEmpresa("DSC_FANTASIA").ToString.Trim & "|"
            Linha01 &= sDsUF.Trim & "|"
            Linha01 &= sIM & "|"
            Linha01 &= sRatISSQN & "|" & vbNewLine

        Catch ex As Exception
            Linha01 = String.Empty

            Throw New Exception("Erro Linha01 - " & vbNewLine & ex.Message)
        End Try

    End Function

  Private Function Linha02(ByVal sCnpj As String, ByVal sNome As String) As String

    Try
      Linha02 = String.Empty
      ' The record is left out entirely when both the buyer CNPJ and the buyer name are blank.
      ' Otherwise both values are written untrimmed.
      If sCnpj.Trim <> String.Empty OrElse sNome.Trim <> String.Empty Then
        Linha02 = "02|"
        Linha02 &= sCnpj & "|"
        Linha02 &= sNome & "|" & vbNewLine
      End If
    Catch ex As Exception
      Linha02 = String.Empty

      Throw New Exception("Erro Linha02 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Writes one record 10 per product, with quantity at 4 decimals, unit price at 3 and the other
  ''' amounts at 2. Any comma decimal separator from FormatDec is replaced by a dot, so 12,50 goes
  ''' out as 12.50. An empty or Nothing list gives an empty string.
  ''' </summary>
  Private Function Linha10(ByRef strProduto As List(Of ClassSAT.SAT.ProdutoSat)) As String
    Try

      Linha10 = String.Empty
      If strProduto IsNot Nothing AndAlso strProduto.Count > 0 Then
        For z As Integer = 0 To strProduto.Count - 1
          With strProduto(z)
            Linha10 &= "10|"
            Linha10 &= .sSeq & "|"
            Linha10 &= .sIcms.Trim() & "|"
            Linha10 &= objAUX.FormatDec(.sQtd, 4, True).Replace(",", ".") & "|"
            Linha10 &= objAUX.FormatDec(.sVlrUnitario, 3, True).Replace(",", ".") & "|"
            Linha10 &= "D$|" & objAUX.FormatDec(.sDesconto, 2, True).Replace(",", ".") & "|"
            Linha10 &= .sCodPrd.Trim() & "|"
            Linha10 &= .sNcm.Trim() & "|"
            Linha10 &= .sCfop.Trim() & "|"
            Linha10 &= .sUnidade.Trim() & "|"
            Linha10 &= .sDscPrd.Trim() & "||"
            Linha10 &= .sOrigemIcms.Trim & "|"
            Linha10 &= .sCodSitIcms & "|"
            Linha10 &= .sModBc & "|"
            Linha10 &= .sCodPis & "|"
            Linha10 &= objAUX.FormatDec(.sPerPis, 2, True).Replace(",", ".") & "|"
            Linha10 &= .sCodCofins & "|"
            Linha10 &= objAUX.FormatDec(.sPerCofins, 2, True).Replace(",", ".") & "|"
            Linha10 &= .sIndRegra & "|"
            Linha10 &= .sCest & "|"
            Linha10 &= objAUX.FormatDec(.sLeiImposto, 2, True).Replace(",", ".") & "|" 'Lei 12741
            ' The municipal tax field is always left empty.
            Linha10 &= "|" 'Tributo Municipal
            ' A missing item value is formatted as zero rather than failing.
            Linha10 &= objAUX.FormatDec(If(.svItem, "0"), 2, True).Replace(",", ".") & "|" 'v.Item
            Linha10 &= vbNewLine
          End With

        Next z

      End If

    Catch ex As Exception
      Linha10 = String.Empty

      Throw New Exception("Erro Linha10 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Record 12 carries the adjustment type followed by its value at two decimals.
  ''' </summary>
  Private Function Linha12(ByVal strVda As ClassSAT.SAT.VendaSat) As String

    Try

      Linha12 = "12|"
      Linha12 &= strVda.sAcrDesc.Trim & "|"
      Linha12 &= objAUX.FormatDec(strVda.sValorAcrDesc, 2, True).Replace(",", ".") & "|" & vbNewLine
    Catch ex As Exception
      Linha12 = String.Empty

      Throw New Exception("Erro Linha12 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Writes one record 14 per payment, in the order GerarSat sorted them. The administrator field
  ''' and its closing pipe are added only when sAdmC is non-empty, so "14|01|10.00|" becomes
  ''' "14|01|10.00|" + the administrator + "|".
  ''' </summary>
  Private Function Linha14(ByRef strPgt As List(Of ClassSAT.SAT.PagamentoSat)) As String

    Try
      Linha14 = String.Empty
      For z As Integer = 0 To strPgt.Count - 1
        With strPgt(z)
          Linha14 &= "14|"
          Linha14 &= .sFormaPgt.Trim() & "|"
          Linha14 &= objAUX.FormatDec(.sValorPgt, 2, True).Replace(",", ".") & "|"
          If .sAdmC <> String.Empty Then Linha14 &= .sAdmC.Trim() & "|" & vbNewLine Else Linha14 &= vbNewLine
        End With
      Next
    Catch ex As Exception
      Linha14 = String.Empty

      Throw New Exception("Erro Linha14 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Record 15 carries the total tax amount passed from the sale, at two decimals.
  ''' </summary>
  Private Function Linha15(ByVal vCFeLei12741 As String) As String

    Try
      Linha15 = "15|"
      Linha15 &= objAUX.FormatDec(vCFeLei12741, 2, True).Replace(",", ".") & "|" & vbNewLine

    Catch ex As Exception
      Linha15 = String.Empty

      Throw New Exception("Erro Linha15 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Joins the promotional lines into one field where each line fills exactly the printer width.
  ''' The width comes from "Impressora QtCol", with 48 as the default and the minimum. A shorter
  ''' line is padded and its last column set to ".", so "PROMO" becomes PROMO, 42 spaces and a dot.
  ''' A longer line is cut at the width, and a Nothing list yields "16||".
  ''' </summary>
  Private Function Linha16(ByVal lsMsgPromocional As List(Of String)) As String
    Dim sMsgFinalPromocional As String = String.Empty
    Dim iTemp As Integer = 48
    Dim itamTmp As String = iTemp.ToString

    Try

      If lsMsgPromocional IsNot Nothing Then
        ' The INI path is resolved once into the shared sINISHP and reused afterwards.
        If String.IsNullOrEmpty(sINISHP) Then
          objAUX.GetWindowsDir(sINISHP, "")
          sINISHP = System.IO.Path.Combine(sINISHP, "7Shop.ini")
        End If
        objINI.VarInis("SAT", "Impressora QtCol", itamTmp, sINISHP, "RW")
        If String.IsNullOrEmpty(itamTmp) OrElse Not Integer.TryParse(itamTmp.Trim, iTemp) Then iTemp = 48

        If iTemp < 48 Then
          iTemp = 48
        End If

        For i = 0 To lsMsgPromocional.Count - 1
          itamTmp = lsMsgPromocional(i).Trim.PadRight(iTemp + 1)
          itamTmp = itamTmp.Substring(0, iTemp)
          If RTrim(itamTmp).Length < iTemp Then
            itamTmp = itamTmp.Substring(0, iTemp - 1) & "."
          End If
          sMsgFinalPromocional &= itamTmp
        Next
      End If

      Linha16 = "16|"
      Linha16 &= sMsgFinalPromocional & "|" & vbNewLine

    Catch ex As Exception
      Linha16 = String.Empty

      Throw New Exception("Erro Linha16 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Overload that writes the given text into record 16 as it is, with no width formatting.
  ''' </summary>
  Private Function Linha16(ByVal sInfo As String) As String

    Try
      Linha16 = "16|"
      Linha16 &= sInfo & "|" & vbNewLine

    Catch ex As Exception
      Linha16 = String.Empty

      Throw New Exception("Erro Linha16 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Record 17 carries the port, the port settings, the whole "Impressora" INI value (semicolons
  ''' included, in one field) and the "tpExtrato" setting.
  ''' </summary>
  Private Function Linha17(ByVal strImp As ClassSAT.SAT.ImpressoraSat) As String
    Dim sImp As String = New String(String.Empty)
    Dim sPadrao As String = New String(String.Empty)

    Try
      objINI.VarIni("SAT", "Impressora", sImp, sWinDir & "\7shop.ini", "RW")
      objINI.VarIni("SAT", "tpExtrato", sPadrao, sWinDir & "\7shop.ini", "RW")

      Linha17 = "17|"
      Linha17 &= strImp.sPorta & "|"
      Linha17 &= strImp.sPortaCfg & "|"
      Linha17 &= sImp & "|"
      Linha17 &= sPadrao & "|" & vbNewLine
    Catch ex As Exception
      Linha17 = String.Empty

      Throw New Exception("Erro Linha17 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Record 20 carries the number, the access key, a fixed cancellation reason and the CNPJ/CPF of
  ''' the earlier document.
  ''' </summary>
  Private Function Linha20(ByVal sChave As String, ByVal sDestCnpj As String, ByVal sNrNum As String) As String

    Try
      Linha20 = "20|"
      Linha20 &= sNrNum & "|| | |"
      Linha20 &= sChave & "|CANCELADO LOGISTA OU QUEDA ENERGIA|"
      Linha20 &= sDestCnpj & "|" & vbNewLine
    Catch ex As Exception
      Linha20 = String.Empty

      Throw New Exception("Erro Linha20 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Record 21 carries the temporary folder followed by a semicolon.
  ''' </summary>
  Private Function Linha21(ByVal sPathTemp As String) As String

    Try
      Linha21 = "21|"
      Linha21 &= sPathTemp & ";" & vbNewLine
    Catch ex As Exception
      Linha21 = String.Empty

      Throw New Exception("Erro Linha21 - " & vbNewLine & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Each record 82 is "82|" followed by a double quote and then the text, with nothing closing it.
  ''' </summary>
  Private Function Linha82(ByVal sTextoLivre As String) As String

    Try
      Linha82 = "82|"""
      Linha82 &= sTextoLivre & vbNewLine
    Catch ex As Exception
      Linha82 = String.Empty
      Throw New Exception("Erro Linha82 - " & vbNewLine & ex.Message)
    End Try

  End Function
  ''' <summary>
  ''' Trailer record 91 carries the current date and time from DToST.
  ''' </summary>
  Private Function Linha91() As String

    Try
      Linha91 = "91|"
      Linha91 &= objDATA.DToST(Now, False) & vbNewLine

    Catch ex As Exception
      Linha91 = String.Empty

      Throw New Exception("Erro Linha91 - " & vbNewLine & ex.Message)
    End Try

  End Function

  '*------------------------------------------------------------*
  '* Função    : LimpaPastas                                    *
  '* Objetivo  : Limpar Pasta de Arquivos Envio e Retorno       *
  '*             LOG gravar todo o processo                     *
  '* Parametros: bInicio -> True chamada no Inicio Alertar      *
  '*                        Resposta p/ Conferencia             *
  '* Retorno   : Nenhum                                         *
  '*------------------------------------------------------------*
  Private Sub LimpaPastas(ByVal bInicio As Boolean)
    ' Deletes the request and the response for this terminal. At startup (bInicio True), a
    ' leftover response is first handed to VerificaVendaPendente. File.Delete does not fail when
    ' that call's LerArquivo has already removed the file. Each deletion, and any exception, is
    ' recorded with the "_" selector instead of being thrown.
    Dim sLog As String = String.Empty

    Try
      'Arquivo da Pasta Envio
      If IO.File.Exists(_sPathEnv & _sArq) Then
        sLog &= "Arquivo " & _sPathEnv & _sArq & " (DELETADO)" & vbNewLine
        IO.File.Delete(_sPathEnv & _sArq)
      End If

      If IO.File.Exists(_sPathResp & _sArq) Then
        'gravar aqui se existir retorno
        If bInicio Then
          Mensagem("Encontrado Arquivo de Retorno", False)
          VerificaVendaPendente()
        End If
        sLog &= "Arquivo " & _sPathResp & _sArq & " (DELETADO)" & vbNewLine
        IO.File.Delete(_sPathResp & _sArq)
      End If
    Catch ex As Exception
      sLog &= "Exception: " & ex.ToString() & vbNewLine

    Finally

      If sLog <> String.Empty Then
        CriaLog(sLog, "_")
      End If

    End Try

  End Sub

  '*----------------------------------------------------------------------*
  '* Função    : Mensagem                                                 *
  '* Objetivo  : Atualiza Label Mensagem                                  *
  '*                                                                      *
  '* Parametros: sMsg       -> Mensagem                                   *
  '*             bFinalizou -> Operação Finalizada                        *
  '* Retorno   :                                                          *
  '*----------------------------------------------------------------------*
  Public Delegate Sub _MSG(ByVal _sMsg As String, ByVal Bfinalizou As Boolean)

  ''' <summary>
  ''' Updates the status label, marshalling to the UI thread through Invoke when needed. With
  ''' bFinalizou True it also finishes the operation. It shows OK, clears the folders and sets a
  ''' default success or failure text. It enlarges the form for detail text and appends the printer
  ''' message when printing failed. On success it closes the form after a pause, which depends on
  ''' the operation type.
  ''' </summary>
  Private Sub Mensagem(ByVal smsg As String, ByVal bFinalizou As Boolean)
    Dim d As _MSG = Nothing

    Try
      If Me.InvokeRequired Then

        d = New _MSG(AddressOf Mensagem)
        Me.Invoke(d, New Object() {smsg, bFinalizou})
      Else

        MsgLabel.Text = smsg
        MsgLabel.Refresh()
        Me.Refresh()

        If bFinalizou Then

          OkButton.Visible = True
          OkButton.Enabled = True
          OkButton.Select()
          ' Clearing both folders here means a finished operation never leaves a request or
          ' response behind.
          LimpaPastas(False)

          _bEncontrado = bFinalizou

          With _strRetornoSat
            If _bRealizou Then
              MsgLabel.ForeColor = Color.DarkBlue
              If .sMsgRet.Trim = String.Empty Then
                .sMsgRet = "Operação Realizada Com Sucesso !" & vbNewLine
              End If
            Else
              If .sMsgRet Is Nothing OrElse .sMsgRet.Trim = String.Empty Then
                .sMsgRet = "Erro ao Realizar Operação !" & vbNewLine
              End If
            End If

            If .sMsgRetTexto IsNot Nothing AndAlso .sMsgRetTexto.Trim() <> String.Empty Then
              RetornoTextBox.Text = .sMsgRetTexto.Trim
              ' The larger size makes room for the detail text box, and the minimum is raised with
              ' it so the form cannot shrink back over it.
              Me.Size = New Size(560, 272)
              Me.MinimumSize = New System.Drawing.Size(560, 272)
            End If
            MsgLabel.Text = .sMsgRet.Trim & vbNewLine
            If Not _bImprimiu AndAlso Not String.IsNullOrEmpty(.sMsgImp) Then
              MsgLabel.Text &= .sMsgImp.Trim
            End If
            If _bRealizou Then
              If _eTipoOpe = ClassSAT.SAT.TipoSat.TextoLivre Then 'TEXTO LIVRE
                MsgLabel.Refresh()
                Me.Refresh()
                Application.DoEvents()
                ' pause application to display information to the screen before exitting your application.
                Threading.Thread.Sleep(500)
                Sair()
                Exit Sub
              End If
              ' An emitted sale or a cancellation hides OK and closes after 1.5 seconds. Free text
              ' closes after 0.5 seconds. The drawer closes at once, and other operations wait for
              ' the OK button.
              If (_eTipoOpe = ClassSAT.SAT.TipoSat.EnviarDadosVenda AndAlso _bEmitiuSAT) OrElse _eTipoOpe = ClassSAT.SAT.TipoSat.CancelarUltimaVenda Then
                OkButton.Visible = False
                MsgLabel.Refresh()
                Me.Refresh()
                Application.DoEvents()
                ' pause application to display information to the screen before exitting your application.
                Threading.Thread.Sleep(1500)
                Sair()

                Exit Sub
              End If


              If _eTipoOpe = ClassSAT.SAT.TipoSat.AcionarGaveta Then
                Application.DoEvents()
                Sair()
              End If
            End If

          End With

        End If
      End If

    Catch tEx As Threading.ThreadAbortException

    Catch ex As Exception
      Throw New Exception("Erro Mensagem - " & ex.Message)
    End Try

  End Sub

  '*---------------------------------------------------------------*
  '* Função    : Sair()                                            *
  '* Objetivo  : Fechar Componente                                 *
  '*                                                               *
  '* Parametros:                                                   *
  '* Retorno   : nenhum                                            *
  '*---------------------------------------------------------------*
  Private Sub Sair()

    Try
      Me.Close()
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro Sair", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
    End Try

  End Sub

  '*-------------------------------------------------------------------*
  '* Função    : thTexto                                               *
  '* Objetivo  : Trata Thread para Imprimir Texto                      *
  '*                                                                   *
  '* Parametros: nenhum                                                *
  '* Retorno   : nenhum                                                *
  '*-------------------------------------------------------------------*
  Private Sub thTexto()
    ' Prints in text mode and hands the result and the printer text to FechaTexto, which returns
    ' to the UI thread when needed.
    Dim bRealizou As Boolean
    Dim sLog As String = New String(String.Empty)
    Try

      bRealizou = ImpressaoLocal(sLog, True)
      FechaTexto(bRealizou, sLog)
    Catch ex As Exception
      Mensagem("Erro Texto - " & ex.Message, False)
    End Try

  End Sub

  '*-------------------------------------------------------------------------*
  '* Função    : VerificaVendaPendente                                       *
  '* Objetivo  : Verifica Existencia de Venda Pendente                       *
  '*                                                                         *
  '* Parametros:                                                             *
  '* Retorno   : nenhum                                                      *
  '*-------------------------------------------------------------------------*
  Private Sub VerificaVendaPendente()
    ' Reports a response left from an earlier run. It is parsed into fresh structures, logged with
    ' the response header and registered as an occurrence with the sale number, store code and
    ' user. LerArquivo also updates _bImprimiu and _bEmitiuSAT on the form. All errors are
    ' swallowed so startup continues.
    Dim strVenda As ClassSAT.SAT.VendaSat
    Dim strRet As ClassSAT.SAT.RetornoSat
    Dim sLogPend As String = ""
    strVenda = New ClassSAT.SAT.VendaSat
    strRet = New ClassSAT.SAT.RetornoSat
    Try
      LerArquivo(strVenda, sLogPend, strRet)
      Try
        Dim slog As String = "*** Arquivo Pendente: " & vbNewLine & sLogPend
        CriaLog(slog, "R")
        Conexao.Util.Registra_Ocor("Venda " & strVenda.sNroVda & " Encontrada em " & _sPathResp & ", Verifique !", objDATA.DToST(Now, False), sCodLoja, "K", strVenda.sNroVda, ProPublicas.sUser, _oComando.Connection)
      Catch

      End Try
    Catch

    End Try

  End Sub

  '---- KEY DOWN
  Private Sub FormRetorno_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

    ' Escape raises bESC only while no response has been found and at least 30 seconds have passed
    ' since _dtInicio. A press after 12 seconds is ignored.
    Try
      Select Case e.KeyValue
        Case Keys.Escape
          If _bEncontrado = False Then
            If DateAndTime.DateDiff(DateInterval.Second, _dtInicio, Now) >= 30 Then
              bESC = True
            End If
          End If
      End Select
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show(Me, ex.Message, "Erro FormRetorno_KeyDown", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
    End Try

  End Sub

    ''' <summary>
    ''' Record codes expected in the response file. LerArquivo pads only Retorno to two digits
    ''' ("09") and compares the others as plain numbers.
    ''' </summary>
    Enum CamposRetorno
        Retorno = 9
        FormaPagamento = 14
        Mensagem = 30
        MsgTexto = 32
        CPFCNPJ = 71
        NroNcfe = 72
        Chave = 73
        NroControle = 74
        Maquina = 75
        NroNcfeCancel = 76
        Modelo = 79
        RetImpressora = 80
        MsgImpressora = 81
    End Enum

End Class
