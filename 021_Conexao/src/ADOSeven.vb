Imports System
Imports System.Math
Imports System.Data
Imports System.Windows
Imports System.Windows.Forms

Public Class ADOSeven

#Region "- Membros -"

#Region "   Conectividade"

    'Declaração Da Função Da WININET (Estado Da Conexão De Rede)
    Private Declare Function InternetGetConnectedState _
    Lib "wininet" (ByRef Description As Integer, _
    ByVal ReservedValue As Integer) As Boolean

    ''' <summary>
    ''' Verifica Se O Servidor De Dados Está Acessível Pela Rede
    ''' </summary>
    ''' <param name="sURL">IP Do Servidor</param>
    ''' <param name="bPing">True Para Testar Com Ping</param>
    ''' <param name="sMsg">Mensagem De Retorno</param>
    ''' <returns>True Para Rede Disponível</returns>
    Public Shared Function IsConnectedToInternet(ByVal sURL As String, _
        ByVal bPing As Boolean, ByRef sMsg As String) As Boolean

        Dim bConectado As Boolean
        Dim iDescricao As Integer
        Dim sTimeout As String = "1"
        Dim sPingMsg As String = "N"

        Try
            sMsg = String.Empty

            'Endereços Com Porta Ou Nomes De Host Não São Pingados
            If sURL.IndexOf(",") >= 0 OrElse Not Auxiliares.Publicas.objAUX.TestNumero(sURL.Replace(".", "")) Then
                bPing = False
            End If

            If Not bPing Then
                bConectado = InternetGetConnectedState(iDescricao, 0)
                If Not bConectado Then
                    sMsg = "Não Usou Ping IP= " & sURL
                End If
            Else
                Auxiliares.Publicas.objINI.VarIni("Ping", "Timeout", sTimeout, CurDir() & "\online.ini", "RW")
                If My.Computer.Network.Ping(sURL, Convert.ToInt32(sTimeout) * 1000) Then
                    bConectado = True
                Else
                    sMsg = "Não Conseguiu Pingar No Ip = " & sURL
                    bConectado = False
                    Auxiliares.Publicas.objINI.VarIni("Ping", "PingMsg", sPingMsg, CurDir() & "\online.ini", "RW")
                    If sPingMsg = "S" Then
                        bConectado = (MessageBox.Show("Não Foi Possível Pingar No Servidor De Dados.Deseja Forçar A Conexão?", "Atenção", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes)
                    Else
                        bConectado = InternetGetConnectedState(iDescricao, 0)
                    End If
                End If
            End If

        Catch objEx As Threading.ThreadAbortException
            Throw objEx
        Catch exPing As Net.NetworkInformation.PingException
            bConectado = False
            Auxiliares.Publicas.objINI.VarIni("Ping", "PingMsg", sPingMsg, CurDir() & "\online.ini", "RW")
            If sPingMsg = "S" Then
                bConectado = (MessageBox.Show("Não Foi Possível Pingar No Servidor De Dados.Deseja Forçar A Conexão?", "Atenção", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes)
            Else
                bConectado = InternetGetConnectedState(iDescricao, 0)
            End If
        Catch ex As Exception
            bConectado = False
            MessageBox.Show(ex.Message, "Erro IsConnectedToInternet", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bConectado

    End Function

#End Region 'Fim - Conectividade

#Region "   DBF"

    Public Class DBF

#Region "   - Variáveis Do Usuário -"

        Private Shared Cd_user As String
        Private Shared Cd_senha As String
        Private Shared Cd_autori As String
        Private Shared Cd_autori2 As String
        Private Shared Ds_fanta As String
        Private Shared Hr_stamp As String
        Private Shared Id_logon As String
        Private Shared Id_termcx As String
        Private Shared Dt_termcx As String
        Private Shared Pc_cms As Decimal
        Private Shared St_reg As String
        Private Shared Tp_fun As String
        Private Shared Cd_mat As String
        Private Shared Pc_limd1 As String
        Private Shared sDLLPath As String

#End Region 'Fim - Variáveis Do Usuário

#Region "   - Propriedades -"

        Public Shared Property CdUserProperty() As String
            Get
                Return Cd_user
            End Get
            Set(ByVal value As String)
                Cd_user = value
            End Set
        End Property

        Public Shared Property CdSenhaProperty() As String
            Get
                Return Cd_senha
            End Get
            Set(ByVal value As String)
                Cd_senha = value
            End Set
        End Property

        Public Shared Property CdautoriProperty() As String
            Get
                Return Cd_autori
            End Get
            Set(ByVal value As String)
                Cd_autori = value
            End Set
        End Property

        Public Shared Property Cdautori2Property() As String
            Get
                Return Cd_autori2
            End Get
            Set(ByVal value As String)
                Cd_autori2 = value
            End Set
        End Property

        Public Shared Property DsfantaProperty() As String
            Get
                Return Ds_fanta
            End Get
            Set(ByVal value As String)
                Ds_fanta = value
            End Set
        End Property

        Public Shared Property HrstampProperty() As String
            Get
                Return Hr_stamp
            End Get
            Set(ByVal value As String)
                Hr_stamp = value
            End Set
        End Property

        Public Shared Property IdlogonProperty() As String
            Get
                Return Id_logon
            End Get
            Set(ByVal value As String)
                Id_logon = value
            End Set
        End Property

        Public Shared Property IdtermcxProperty() As String
            Get
                Return Id_termcx
            End Get
            Set(ByVal value As String)
                Id_termcx = value
            End Set
        End Property

        Public Shared Property DttermcxProperty() As String
            Get
                Return Dt_termcx
            End Get
            Set(ByVal value As String)
                Dt_termcx = value
            End Set
        End Property

        Public Shared Property PccmsProperty() As Decimal
            Get
                Return Pc_cms
            End Get
            Set(ByVal value As Decimal)
                Pc_cms = value
            End Set
        End Property

        Public Shared Property StregProperty() As String
            Get
                Return St_reg
            End Get
            Set(ByVal value As String)
                St_reg = value
            End Set
        End Property

        Public Shared Property TpFunProperty() As String
            Get
                Return Tp_fun
            End Get
            Set(ByVal value As String)
                Tp_fun = value
            End Set
        End Property

        Public Shared Property CdMatProperty() As String
            Get
                Return Cd_mat
            End Get
            Set(ByVal value As String)
                Cd_mat = value
            End Set
        End Property

        Public Shared Property PcLimd1Property() As Decimal
            Get
                Return CDec(Pc_limd1)
            End Get
            Set(ByVal value As Decimal)
                Pc_limd1 = CStr(value)
            End Set
        End Property

#End Region 'Fim - Propriedades

#Region "   Append"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Inclusão De Um Novo Registro Na Base De Dados)
        Private Declare Function APOAppend _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function Append(ByVal iAlias As Integer) As Boolean
            Return (APOAppend(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Append

#Region "   BOF"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOBOF (Teste Início Arquivo)
        Private Declare Function APOBOF _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function BOF(ByVal iAlias As Integer) As Boolean
            Return (APOBOF(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - BOF

#Region "     CloseDBF"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Fecha O Contexto Da Base Aberta Pelo Alias)
        Private Declare Function APOFechaBD _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function CloseDBF(ByVal iAlias As Integer) As Boolean

            Return (APOFechaBD(iAlias) <> 0)

        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - CloseDBF

#Region "     CreateTable"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Criação De Base De Dados)
        Private Declare Function APOCriarTabela _
        Lib "IxrovelDBF.dll" (ByVal sDBF As String, _
        ByVal sStruct As String) As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function CreateTable(ByVal sDBF As String, _
        ByVal sStruct As String) As Boolean

            If APOCriarTabela(sDBF, sStruct) = 0 Then _
                Throw New Exception("Erro ao Criar Tabela: " & sDBF)

            CreateTable = True

        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - CreateTable

#Region "     Delete"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APODelete (Deleta O Registro Ativo Da BD Aberta)
        Private Declare Function APODelete _
            Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
            As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function Delete(ByVal iAlias As Integer) As Boolean
            Delete = (APODelete(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Delete

#Region "     Edit"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Coloca O Alias Em Modo De Edição Para Escrita)
        Private Declare Function APOEdit _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function Edit(ByVal iAlias As Integer) As Boolean
            Return APOEdit(iAlias) <> 0
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Edit

#Region "     EOF"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOEOF (Testa Final Do Arquivo Do Alias)
        Private Declare Function APOEOF _
            Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function EOF(ByVal iAlias As Integer) As Boolean

            Return (APOEOF(iAlias) <> 0)

        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - EOF

#Region "     Index"

#Region "      - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Seleção De Índices Presentes NO Alias De Trabalho
        Private Declare Function APOIndex _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer, _
        ByVal sOrder As String) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "      - Funções Do C -"

        Public Shared Function Index(ByVal iAlias As Integer, _
            ByVal sTagName As String) As Boolean

            'Seleciona O Arquivo De Índice Ativo De Acordo Com sTagName
            If APOIndex(iAlias, sTagName) = 0 Then _
                Throw New Exception("Erro: Indice " & sTagName & ", Não Localizado")

            Return True

        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Index

#Region "     IniciaBD"

#Region "      - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Abertura Da Base De Dados E Seus Índices No Alias Informado)
        Private Declare Function APOIniciaBD _
        Lib "IxrovelDBF.dll" (ByVal cTpOpen As Char, _
        ByVal sAlias As String, _
        ByVal sFile As String, _
        ByVal sPathArqInd As String, _
        ByVal sIndice As String, _
        ByVal sTagName As String, _
        ByVal sOpcInd As String, _
        ByVal bExclusive As Boolean, _
        ByVal bTagSeq As Boolean, _
        ByVal bDispMSG As Boolean, _
        ByVal bASCII As Boolean) _
        As Integer

#End Region 'Fim - Instrução Do C

#End Region 'Fim - IniciaBD

#Region "     FieldAs..."

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Recupera Conteúdo Do Campo Do Alias Ativo Na Varável
        Private Declare Function APOFieldByName _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer, _
        ByVal sCampo As String, _
        ByVal Conteudo As String, _
        ByVal iConteudo As Integer) _
        As Integer

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Recupera Conteúdo Formatado Do Campo Do Alias Ativo Na Varável
        Private Declare Function APOFieldGet _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer, _
        ByVal sCampo As String, _
        ByVal Conteudo As String, _
        ByVal iConteudo As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "     FieldBoolean"

        '---------------------------------------------------------------------------
        Public Shared Function FieldAsBoolean( _
            ByVal iAlias As Integer, _
            ByVal sCampo As String _
        ) As Boolean

            Dim sPad As String = New String(ControlChars.NullChar, 255)

            If (APOFieldByName(iAlias, sCampo, sPad, 0) <> 0) Then

                FieldAsBoolean = _
                   (sPad.Replace(ControlChars.NullChar, "").ToString.Trim.ToUpper = "TRUE")
            Else
                Throw New Exception("Erro: FieldByName('" & sCampo.ToUpper & "').Boolean")
            End If

        End Function
#End Region 'Fim - FieldAsBoolean

#Region "     FieldCampo"
        Public Shared Function FieldCampo( _
            ByVal iAlias As Integer, _
            ByVal sCampo As String _
        ) As Boolean

            Try
                Dim sPad As String = New String(ControlChars.NullChar, 255)

                If (APOFieldByName(iAlias, sCampo, sPad, 0) <> 0) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Function

#End Region 'Fim - FieldCampo
#Region "     FieldDecimal"

        '---------------------------------------------------------------------------
        Public Shared Function FieldAsDecimal( _
            ByVal iAlias As Integer, _
            ByVal sCampo As String _
        ) As Decimal

            Dim sPad As String = New String(ControlChars.NullChar, 255)

            If (APOFieldByName(iAlias, sCampo, sPad, 0) <> 0) Then
                FieldAsDecimal = (Auxiliares.Publicas.objAUX.IXROVELStrToFloat(sPad.Replace(ControlChars.NullChar, "").ToString))

            Else
                Throw New Exception("Erro: FieldByName('" & sCampo.ToUpper & "').Decimal")
            End If

        End Function

#End Region 'Fim - FieldAsDecimal
#Region "     FieldString"

        '---------------------------------------------------------------------------
        Public Shared Function FieldAsString(ByVal iAlias As Integer, ByVal sCampo As String) As String

            Dim sPad As String = New String(ControlChars.NullChar, 255)

            Try
                If (APOFieldByName(iAlias, sCampo, sPad, 0) <> 0) Then
                    Return sPad.Replace(ControlChars.NullChar, "").ToString
                Else
                    Return String.Empty
                End If

            Catch exc As Threading.ThreadAbortException
                FieldAsString = String.Empty
            Catch ex As Exception
                MessageBox.Show(ex.Message, "FieldAstring")
                Return String.Empty
            End Try
        End Function

#End Region 'Fim - FieldAsString
#Region "     FieldAsGet"

        '---------------------------------------------------------------------------
        Public Shared Function FieldAsGet(ByVal iAlias As Integer, ByVal sCampo As String) As String

            Dim sPad As String = New String(ControlChars.NullChar, 255)

            Try
                If (APOFieldGet(iAlias, sCampo, sPad, 0) <> 0) Then
                    Return sPad.Replace(ControlChars.NullChar, "").Replace(".", ",").ToString
                Else
                    Return String.Empty
                End If

            Catch exc As Threading.ThreadAbortException
                FieldAsGet = String.Empty
            Catch ex As Exception
                MessageBox.Show(ex.Message, "FieldAstring")
                Return String.Empty
            End Try
        End Function

#End Region 'Fim - FieldAsGet
#End Region 'Fim - FieldAs...

#Region "     Find"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Seleciona Registro Através De Uma Chave No Arquivo De Indice
        Private Declare Function APOFind _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer, _
        ByVal sChave As String, _
        ByVal bExact As Boolean, _
        ByVal bNear As Boolean) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function Find(ByVal iAlias As Integer, _
            ByVal sSeek As String, ByVal bExact As Boolean, _
            ByVal bNear As Boolean) As Boolean
            Try
                'Seleciona Um Conteudo De Registro De Acordo Com A Chave
                Return APOFind(iAlias, sSeek, bExact, bNear) <> 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Find")
            End Try
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Find

#Region "     RFirst"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Seleciona Registro Inicial Do Arquivo)
        Private Declare Function APOFirst _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function RFirst(ByVal iAlias As Integer) As Boolean
            'Seleciona Registro Inicial Do Arquivo
            RFirst = (APOFirst(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - RFirst

#Region "     RLast"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOLast (Seleciona Registro Final Do Arquivo)
        Private Declare Function APOLast _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function RLast(ByVal iAlias As Integer) As Boolean
            'Seleciona Registro Final Do Arquivo
            RLast = (APOLast(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - RLast

#Region "     Length"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Informa O Tamanho De Um Campo Pertencente Ao Alias Na Variável
        Private Declare Function APOLength _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer, _
        ByVal sCampo As String) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"
#Region "       LengthCampo"

        Public Shared Function LengthCampo(ByVal iAlias As Integer, _
            ByVal sCampo As String) As Integer

            'Retorna O Tamanho De Uma Determinado Descritor De Campo
            Try
                Return APOLength(iAlias, sCampo)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

#End Region 'Fim - LengthCampo
#Region "       LengthCampoD"

        Public Shared Function LengthCampoD(ByVal iAlias As Integer, _
            ByVal sCampo As String) As Decimal


            Try
                Return APOLength(iAlias, sCampo)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

#End Region 'Fim - LengthCampoD
#End Region 'Fim - Funções Do C

#End Region 'Fim - Length

#Region "     RNext"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Seleciona Próximo Registro Da Base Do Alias
        Private Declare Function APONext _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function RNext(ByVal iAlias As Integer) As Boolean
            'Seleciona Próximo Registro Da Base Do Alias
            RNext = (APONext(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - RNext

#Region "     Pack"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOPack (Elimina Os Registros Deletados Da Base De Dados)
        Private Declare Function APOPack _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function Pack(ByVal iAlias As Integer) As Boolean

            Return (APOPack(iAlias) <> 0)

        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Pack

#Region "     Post"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOPost (Escreve Efetivamente Na Base De Dados)
        Private Declare Function APOPost _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function Post(ByVal iAlias As Integer) As Boolean
            Return (APOPost(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Post

#Region "     RPrior"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        '(Seleciona Registro Imediatamente Superior
        Private Declare Function APOPrior _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function RPrior(ByVal iAlias As Integer) As Boolean
            'Seleciona Registro Imediatamente Superior
            RPrior = (APOPrior(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - RPrior

#Region "     RLock"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APORLock (Tenta Executar Um Travamento Não Destrutivo No Registro Ativo Do Alias)
        Private Declare Function APORLock _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function RLock(ByVal iAlias As Integer) As Boolean
            'Trava Registro Ativo Da Base Para Edição
            RLock = (APORLock(iAlias) <> 0)
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - RLock

#Region "     RecAll"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APORecAll (Recupera Todos Os Registros Da BD )
        Private Declare Function APORecAll _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function RecAll(ByVal iAlias As Integer) As Integer
            'Recupera Todos Os Registros Deletados
            RecAll = (APORecAll(iAlias))
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - RecAll

#Region "     RecCount"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APORecCount (Conta A Quantidade De Registros Da Base)
        Private Declare Function APORecCount _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function RecCount(ByVal iAlias As Integer) As Integer
            'Retorna O Número De Registros Da Base
            RecCount = (APORecCount(iAlias))
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - RecCount

#Region "     RecNo"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APORecNo (Informa O Número Do Registro Corrente)
        Private Declare Function APORecNo _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"
        Public Shared Function RecNo(ByVal iAlias As Integer) As Integer
            'Retorna O Número Do Registro Selecionado Na Base De Dados
            RecNo = APORecNo(iAlias)
        End Function
#End Region 'Fim - Funções Do C

#End Region 'Fim - RecNo

#Region "     Replace"

#Region "      - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOReplace (Edita O Conteúdo De Um Campo Com O Informado Na Variável)
        Private Declare Function APOReplace _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer, _
        ByVal pCampo As String, _
        ByVal pConteudo As String) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "      - Funções Do C -"

        Public Shared Function ReplaceAsString(ByVal iAlias As Integer, _
            ByVal sCampo As String, ByVal sConteudo As String) As Boolean

            Return APOReplace(iAlias, sCampo, sConteudo)

        End Function
#End Region 'Fim - Funções Do C

#End Region 'Fim - Replace

#Region "     UnLock"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOUnLock (Remove Travamento Criado Por RLock)
        Private Declare Function APOUnLock _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function UnLock(ByVal iAlias As Integer) As Boolean
            'Remove O Travamento Do Registro Ativo Do Alias
            UnLock = APOUnLock(iAlias) <> 0
        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - UnLock

#Region "     Used"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOUsed (Usado Para Verificar Se A Base De Dados Está Aberta)
        Public Declare Function APOUsed _
        Lib "IxrovelDBF.dll" (ByVal sAlias As String) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function Used(ByVal sAlias As String, ByRef iArea As Integer) As Boolean

            'Rotina Que Informa O Estado De Um Determinado Alias .
            'Se Aberto = Retorna O iArea Em Uso
            'Se Fechado = Retorna -1

            iArea = APOUsed(sAlias)
            Return iArea >= 0

        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Used

#Region "     SetDele"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        'APOUseDeleted (Tratar Registros Marcados Como Deletados Como Ativos)
        Private Declare Function APOUseDeleted _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer, _
        ByVal bUse As Boolean) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function SetDele(ByVal iAlias As Integer, _
        ByVal bUse As Boolean) As Boolean

            'Tratamento Para Pegar Os Deletados
            SetDele = (APOUseDeleted(iAlias, bUse) <> 0)

        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - SetDele

#Region "     Zap"

#Region "   - Instrução Do C -"

        'Declaração Da Função C Do Arquivo SHPDBF.DLL
        Private Declare Function APOZap _
        Lib "IxrovelDBF.dll" (ByVal iAlias As Integer) _
        As Integer

#End Region 'Fim - Instrução Do C

#Region "   - Funções Do C -"

        Public Shared Function Zap(ByVal iAlias As Integer) As Boolean

            Return (APOZap(iAlias) <> 0)

        End Function

#End Region 'Fim - Funções Do C

#End Region 'Fim - Zap

#Region "    *> Iniciar *>"
        '************************************************************************
        'Descrição.....: Limpa e carrega o ambiente para iniciar a iteração
        Public Shared Sub Iniciar( _
            ByVal sCaminho As String _
        )


            'Carregamento global do ambiente de trabalho
            Auxiliares.Publicas.Ambiente(sCaminho)
            sDLLPath = Application.StartupPath

            'Zerando as variáveis públicas
            CdUserProperty = String.Empty
            CdUserProperty = String.Empty
            CdSenhaProperty = String.Empty
            CdautoriProperty = String.Empty
            Cdautori2Property = String.Empty
            DsfantaProperty = String.Empty
            HrstampProperty = String.Empty
            IdlogonProperty = String.Empty
            IdtermcxProperty = String.Empty
            DttermcxProperty = String.Empty
            PccmsProperty = 0.00
            StregProperty = String.Empty
            TpFunProperty = String.Empty
            CdMatProperty = String.Empty
            PcLimd1Property = 0.00

        End Sub
        'Fim - Iniciar

#End Region 'Fim - Iniciar

#Region "   *> AcessarModulos *>"
        '
        ' --> AcessarModulos
        ' Verifica se o usuario tem acesso ao módulo solicitado
        Public Shared Function AcessarModulos( _
        ByVal Cd_user As String, _
        ByVal Cd_senha As String, _
        ByVal Cd_modul As String _
        ) As Boolean

            '------------------------------------------------------------------
            'Declaração De Variáveis
            '------------------------------------------------------------------
            Dim iACE As Integer = -1
            Dim iUSR As Integer = -1
            Dim bOk As Boolean
            Dim bArqAberto1 As Boolean = False
            Dim bArqAberto2 As Boolean = False

            bOk = False

            '------------------------------------------------------------------
            'Retorno Default Da Função
            '------------------------------------------------------------------
            AcessarModulos = False

            Try

                'Abertura Do Arquivo De Acessos
                If Used("ACE", iACE) = False Then _
                bArqAberto1 = SvAbreArq(iACE, "ACE", Auxiliares.Publicas.sPathDBF & "dbaccess.dbf", Auxiliares.Publicas.sPathDBF, False, True, True)

                'Abertura Do Arquivo De Usuários
                If iACE >= 0 Then
                    If Used("USR", iUSR) = False Then _
                    bArqAberto2 = SvAbreArq(iUSR, _
                    "USR", Auxiliares.Publicas.sPathDBF & "dbuser.dbf", Auxiliares.Publicas.sPathDBF, False, True, True)
                End If

                If iACE >= 0 AndAlso iUSR >= 0 Then

                    Index(iACE, "ACE1")
                    Index(iUSR, "USR1")

                    If FCdUser(iUSR, Cd_user, Nothing) Then
                        If FieldAsString(iUSR, "St_reg").Trim <> "A" Then
                            MessageBox.Show("Usuário Inativo", "Atenção", MessageBoxButtons.OK)
                        ElseIf Cd_senha IsNot Nothing AndAlso Cd_senha.Trim <> String.Empty Then
                            If FCdUser(iUSR, Cd_user, Cd_senha) Then
                                bOk = True
                            Else
                                MessageBox.Show("Senha Inválida", "Atenção", MessageBoxButtons.OK)
                            End If
                        Else
                            bOk = True
                        End If

                        If bOk Then
                            If FieldAsString(iUSR, "Tp_fun").Trim <> "S" Then
                                Cd_modul = "modulo" & Cd_modul.Trim
                                Find(iACE, Cd_user.Trim.PadLeft(5) & Cd_modul.PadRight(10), True, False)
                            End If

                            AcessarModulos = FieldAsString(iUSR, "Tp_fun").Trim = "S" OrElse Not EOF(iACE)
                        End If

                    Else
                        MessageBox.Show("Usuário Não Localizado !", _
                        "Atenção", MessageBoxButtons.OK)
                    End If

                End If

            Catch ex As Exception
                AcessarModulos = False
            End Try
            '------------------------------------------------------------------
            'Fecha O Arquivo De Acessos
            '------------------------------------------------------------------
            If bArqAberto1 Then CloseDBF(iACE)

            '------------------------------------------------------------------
            'Fecha O Arquivo De Usuários
            '------------------------------------------------------------------
            If bArqAberto2 Then CloseDBF(iUSR)

        End Function

        ' --> AcessarSubModulos
        ' Verifica se o usuario tem acesso ao submódulo solicitado
        Public Shared Function AcessarSubModulos( _
        ByVal Cd_user As String, _
        ByVal iModulo As Integer, _
        ByVal iFuncao As Integer, _
        Optional ByVal bNegaMaster As Boolean = False _
        ) As Boolean


            'Limpar as variaveis (protecao para nao confundir com as gloabais)
            Dim iUSR As Integer
            Dim bOk As Boolean
            Dim bArqAberto As Boolean
            Dim sAutorizacoes As String = String.Empty

            iUSR = -1
            bArqAberto = False
            bOk = False

            '--- Inicializacao de variaveis
            AcessarSubModulos = False

            Try
                '--- Abertura do arquivo de usuarios
                If Used("USR", iUSR) = False Then _
                bArqAberto = SvAbreArq(iUSR, _
                "USR", Auxiliares.Publicas.sPathDBF & "dbuser.dbf", Auxiliares.Publicas.sPathDBF, False, True, True)

                '-- Definindo ordem de pesquisa (TAGs de indexação)
                If iUSR >= 0 Then

                    '-- Indexacao por usuario
                    Index(iUSR, "USR1")

                    '--- Busca o usuario
                    If FCdUser(iUSR, Cd_user, Nothing) Then
                        If FieldAsString(iUSR, "St_reg").Trim <> "A" Then
                            bOk = False
                        Else
                            bOk = True
                        End If

                        'buscando o usuario
                        If bOk Then

                            If bNegaMaster OrElse (FieldAsString(iUSR, "Tp_fun").Trim <> "S") Then
                                'Separa e pega as autorizações
                                sAutorizacoes = ( _
                                Mid(FieldAsString(iUSR, "Cd_autori"), (iModulo * 10) - 9, 10) & _
                                Mid(FieldAsString(iUSR, "Cd_autori2"), (iModulo * 10) - 9, 10) _
                                )

                            End If

                            'Verifica a autorização da função no módulo
                            If (Mid(sAutorizacoes, iFuncao, 1)) = "N" Then
                                AcessarSubModulos = False
                            Else
                                AcessarSubModulos = True
                            End If
                        Else
                            AcessarSubModulos = False
                        End If

                    Else
                        AcessarSubModulos = False
                    End If


                End If

            Catch ex As Exception
                AcessarSubModulos = False
            End Try


            '------------------------------------------------------------------
            'Fecha O Arquivo De Usuários
            '------------------------------------------------------------------
            If bArqAberto Then _
            CloseDBF(iUSR)

        End Function 'Tenta Acessar Módulo Do Sistema


        ' -- AcessarSubModulos
        Public Shared Function AcessarSubModulos( _
        ByVal Cd_user As String, _
        ByVal Cd_senha As String, _
        ByVal Cd_modul As Integer, _
        ByVal Cd_submodul As Integer, _
        ByVal DispMSG As Boolean, _
        Optional ByVal bNegaMaster As Boolean = False _
        ) As Boolean


            'Limpar as variaveis (protecao para nao confundir com as gloabais)
            Dim iUSR As Integer = -1
            Dim sAutorizacoes As String = String.Empty
            Dim bOk As Boolean
            Dim bArqAberto As Boolean = False

            bOk = False

            '--- Inicializacao de variaveis
            AcessarSubModulos = False

            Try
                '--- Abertura do arquivo de usuarios
                If Used("USR", iUSR) = False Then _
                bArqAberto = SvAbreArq(iUSR, "USR", Auxiliares.Publicas.sPathDBF & "dbuser.dbf", Auxiliares.Publicas.sPathDBF, False, True, True)

                '-- Definindo ordem de pesquisa (TAGs de indexação)
                If iUSR >= 0 Then

                    '-- Indexacao por usuario
                    Index(iUSR, "USR1")

                    '--- Busca o usuario
                    If FCdUser(iUSR, Cd_user, Nothing) Then
                        If FieldAsString(iUSR, "St_reg").Trim <> "A" Then
                            MessageBox.Show("Usuário Inativo", "Atenção", MessageBoxButtons.OK)
                        ElseIf Cd_senha IsNot Nothing AndAlso Cd_senha.Trim <> String.Empty Then
                            If FCdUser(iUSR, Cd_user, Cd_senha) Then
                                bOk = True
                            Else
                                MessageBox.Show("Senha Inválida", "Atenção", MessageBoxButtons.OK)
                            End If
                        Else
                            bOk = True
                        End If

                        If bOk Then
                            If bNegaMaster OrElse (FieldAsString(iUSR, "Tp_fun").Trim <> "S") Then
                                'Separa e pega as autorizações
                                If Cd_modul = 1 Then
                                    sAutorizacoes = (Mid(FieldAsString(iUSR, "Cd_autori"), 1, 10) & _
                                    Mid(FieldAsString(iUSR, "Cd_autori2"), 1, 10))
                                Else
                                    sAutorizacoes = Mid(FieldAsString(iUSR, "Cd_autori"), (Cd_modul * 10) - 9, 10) & _
                                    Mid(FieldAsString(iUSR, "Cd_autori2"), (Cd_modul * 10) - 9, 10)
                                End If

                                'Verifica a autorização do submódulo
                                If Mid(sAutorizacoes, Cd_submodul, 1) = "N" Then
                                    If DispMSG Then _
                                    MessageBox.Show("Acesso Não Permitido !", "Atenção", MessageBoxButtons.OK)
                                Else
                                    AcessarSubModulos = True
                                End If
                            Else
                                AcessarSubModulos = True
                            End If

                        End If

                    Else
                        MessageBox.Show("Usuário Não Localizado !", "Atenção", MessageBoxButtons.OK)
                    End If


                End If

            Catch ex As Exception
                AcessarSubModulos = False

            End Try

            If bArqAberto Then CloseDBF(iUSR)


        End Function
#End Region 'Fim - AcessarModulos

#Region "    *> FCdUser *>"
        '
        ' --> FCdUser
        ' Localiza o usuario (e opcionalmente a senha) no arquivo de usuarios
        Public Shared Function FCdUser( _
            ByVal iUSR As Integer, _
            ByVal sCdUser As String, _
            ByVal sCdSenha As String _
        ) As Boolean

            Dim sSeek As String = New String(CType(String.Empty, Char()))
            Dim sSenha As String = New String(CType(String.Empty, Char()))
            Dim bExact As Boolean = False
            Dim objStr As New Auxiliares.SStrings

            Try
                Index(iUSR, "USR1")

                Try
                    sSeek = objStr.PadL(Trim(sCdUser), 5, " "c)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Erro sSeek", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                Try
                    If sCdSenha IsNot Nothing Then
                        sSenha = sCdSenha.Trim
                        sSenha = Auxiliares.Publicas.objAUX.Cript(Auxiliares.Publicas.objSTR.PadL(sSenha, 5, " "c), "X"c)
                        sSenha = Auxiliares.Publicas.objSTR.PadL(sSenha.Trim, 5, " "c)
                        sSeek &= sSenha
                        bExact = True
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "sCdSenha")
                End Try

                Try
                    FCdUser = Find(iUSR, sSeek, bExact, False)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "FcdUser")
                End Try

            Catch ex As Exception
                FCdUser = False
            End Try

        End Function
#End Region 'Fim - FCdUser

#Region "    *> PedeAutorizacao *>"
        '
        ' --> PedeAutorizacao
        Private Shared Function PedeAutorizacao( _
            ByVal cFuncao As String _
        ) As Boolean

            '------------------------------------------------------------------
            'Declaração Das Variáveis
            '------------------------------------------------------------------
            Dim sMsg As String = String.Empty

            '------------------------------------------------------------------
            'Inicialização Das Variáveis
            '------------------------------------------------------------------
            PedeAutorizacao = False

            '------------------------------------------------------------------
            'Verifica O Código Da Restrição A Ser Autorizada
            '------------------------------------------------------------------
            Select Case cFuncao
                Case "B"
                    sMsg = "Valor de Venda Supera Limite!"
                Case "D"
                    sMsg = "Desconto Maior que Configurado !"
                Case "L"
                    sMsg = "Cliente Com Débitos Vencidos !"
                Case "CC"
                    sMsg = "Cliente Inexistente, Usuário Não Autorizado a Cadastrar !"
                Case "CD"
                    sMsg = "Dependente Não Localizado, Usuário Não Autorizado a Cadastrar !"
                Case "GE"
                    sMsg = "Desconto Inválido, Usuário Não Autorizado a dar Desconto !"
                Case "V"
                    sMsg = "Cliente Com Data De Vencimento Menor Que Data Atual!"
            End Select

            '------------------------------------------------------------------
            'Está Sendo Aguardada A Autorizacao Do Coordenador
            '------------------------------------------------------------------
            If sMsg.Trim IsNot String.Empty Then _
                PedeAutorizacao = (MessageBox.Show(sMsg & ControlChars.Cr & "Autoriza ?", "Atenção", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes)

        End Function
#End Region 'Fim - PedeAutorizacao

#Region "   *> Arquivos *>"

        '****************************************************************************************
        ' ARQUIVOS TEMPORARIOS
        '****************************************************************************************

#Region "     - AbreTMP -"
        Public Shared Function AbreTMP( _
                    ByRef iArea As Integer, _
                    ByVal sAlias As String, ByVal sFile As String, _
                    ByVal sPathArqInd As String, ByVal sIndice As String, _
                    ByVal sTagName As String, ByVal sOpcInd As String, _
                    ByVal bExclusive As Boolean, ByVal bTagSeq As Boolean, _
                    ByVal bDispMSG As Boolean, ByVal bASCII As Boolean) As Boolean


            iArea = -1
            iArea = APOIniciaBD("A"c, sAlias, sFile, sPathArqInd, sIndice, sTagName, sOpcInd, _
                                bExclusive, bTagSeq, bDispMSG, bASCII)

            If iArea = -2 Then Throw New Exception("Alias " & sAlias.ToUpper & ", já está em Uso")
            AbreTMP = (iArea >= 0)

        End Function 'Cria Arquivo Temporario
#End Region 'Fim - AbreTMP

#Region "     - SvAbreArq -"
        Public Shared Function SvAbreArq( _
                    ByRef iArea As Integer, _
                    ByVal sAlias As String, ByVal sFile As String, _
                    ByVal sPathArqInd As String, ByVal bExclusive As Boolean, _
                    ByVal bDispMSG As Boolean, ByVal bASCII As Boolean) As Boolean

            iArea = -1
            iArea = APOIniciaBD("S"c, sAlias, sFile, sPathArqInd, "", "", "", _
                                bExclusive, True, bDispMSG, bASCII)

            If iArea = -2 Then Throw New Exception("Alias " & sAlias.ToUpper & ", já está em Uso")
            Return (iArea >= 0)

        End Function 'Abre Arquivo De Dados
#End Region 'Fim - SvAbreArq

#End Region 'Fim - Arquivos

#Region "   *> OpenDBF *>"
        '
        'Function : OPENDBF
        '
        'Objetivo...: Abrir Conexão Com Base De Dados DBF Através De PATH
        '
        Public Shared Function OpenDbf( _
        ByRef oConexao As OleDb.OleDbConnection, _
        ByVal sPath As String) As Boolean

            Try
                If Trim(sPath) = String.Empty Then sPath = CurDir() & "\"

                'Estabelece Conexão Sem Qualquer Informação De Segurança (# Gambiarra #)
                oConexao = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;" & _
                        "Data Source= " & sPath & ";Extended Properties=dBASE IV;User ID=Admin;Password=;")
                oConexao.Open()

                If oConexao.State <> ConnectionState.Closed Then OpenDbf = True

            Catch ex As Exception
                Return False
            End Try

        End Function 'Abrir Conexão Com Base De Dados DBF Através De PATH

#End Region 'Fim - OpenDBF

#Region "   *> CloseDBF *>"
        ' --> CloseDBF
        ' Função Para Fechar A Conexão Com A Base De Dados DBF
        Public Shared Function CloseDBF(ByRef oConexao As OleDb.OleDbConnection) As Boolean

            Try

                CloseDBF = False

                If oConexao.State <> ConnectionState.Closed Then
                    oConexao.Close()
                    CloseDBF = True
                Else
                    If oConexao.State = ConnectionState.Closed Then _
                        CloseDBF = True
                End If

            Catch ex As Exception
                Return False
            End Try
        End Function 'Fechar A Conexão Com A Base De Dados DBF

#End Region 'Fim - CloseDBF

    End Class

#End Region 'Fim - DBF

#Region "   SQL"

#Region "       Emulador ADO 3.0 Para SQL SERVER"
    ''' <summary>
    ''' Emulador ADO 3.0 Para SQL SERVER
    ''' </summary>
    Public Class SQL


        Private objStr As New Auxiliares.SStrings
        '
        Private fileLog As String = String.Empty
        Private cDataBaseMode As Char = Nothing
        Private SqlServerFunctions As New SqlServer

#Region "           * CONSTRUTORES *"

        Public Sub New(ByVal DataBaseMode As Char)
            cDataBaseMode = DataBaseMode
        End Sub

        Public Sub New()
            cDataBaseMode = "S"c
        End Sub
#End Region
#Region "           - Métodos -"
#Region "               DesconectaSql"
        ''' <summary>
        ''' Realiza A Desconexão Com O Servidor
        ''' </summary>
        ''' <param name="objConexao">SqlClient.SqlConnection</param>
        Public Function DesconectaSql(ByRef objConexao As Object) As Boolean

            Try
                Select Case cDataBaseMode
                    Case "P"
                        DesconectaSql = False
                    Case "S"
                        DesconectaSql = SqlServerFunctions.DesconectaSql(objConexao)
                End Select


                If Not (objConexao Is Nothing) Then _
                    objConexao.Close() : Return True Else Return False

            Catch oExcept As Threading.ThreadAbortException
                Throw oExcept
            Catch ex As Exception
                Throw New Exception("Erro DesconectaSql" & vbCrLf & ex.Message)
            End Try


        End Function

#End Region 'Fim - DesconectaSql
#Region "               ExecSqlNonQuery"
        Public Function ExecSqlNonQuery(ByVal GC As GenericCommand, _
        ByVal bMostraMsg As Boolean, Optional ByVal bTimer As Boolean = True) As Boolean

            Dim bRet As Boolean = False

            Try

                Select Case cDataBaseMode
                    Case "P"
                        bRet = False
                    Case "S"
                        Dim SqlCMD As New SqlClient.SqlCommand
                        If FillSqlCommand(SqlCMD, GC, True) Then bRet = SqlServerFunctions.ExecSqlNonQuery(SqlCMD, bMostraMsg, False, True)
                End Select

            Catch oExcept As Threading.ThreadAbortException
                Throw oExcept
            Catch ex As Exception
                Throw New Exception("Erro ExecSqlNonQuery" & vbCrLf & ex.Message)
            End Try


            Return bRet

        End Function
#End Region 'Fim - ExecSqlNonQuery
#Region "               LerSql"
        ''' <summary>
        ''' Lê Uma Sql String Retornando Um DataTable, Utiliza SqlConnection
        ''' </summary>
        ''' <param name="objDataTable">DataTable Recuperada Da Leitura Da SqlString</param>
        ''' <param name="objConexao">SqlConnection Usada Na Leitura</param>
        ''' <param name="CommandString">SqlString</param>
        ''' <param name="TableName">Nome Da DataTable</param>
        ''' <returns>True Para Retorno De Dados, False Para Ausência Dos Mesmos</returns>
        Public Function LerSql(ByRef objDataTable As DataTable, ByRef objConexao As SqlClient.SqlConnection, _
                               ByVal CommandString As String, ByVal TableName As String) As Boolean

            Dim retorno As Boolean = False
            Dim dataAdapter As SqlClient.SqlDataAdapter

            dataAdapter = New SqlClient.SqlDataAdapter(CommandString, objConexao)

            Try
                'Le SqlString Completa Na DataTable

                If objDataTable Is Nothing Then _
                    objDataTable = New DataTable

                objDataTable.TableName = TableName

                'Utiliza O DataAdapter Para Preencher A DataTable De Acordo Com A SqlString
                retorno = (objConexao.State = ConnectionState.Open AndAlso _
                             dataAdapter.Fill(objDataTable) > 0)

                'Libera O DataAdapter
                dataAdapter.Dispose()

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As Exception
                Throw New Exception("Erro Lersql" & vbCrLf & ex.Message)
            End Try

            'Retorna O Evento De Leitura
            Return retorno

        End Function
        ''' <summary>
        ''' Lê Uma Sql String Retornando Um DataTable, Utiliza SqlCommand
        ''' </summary>
        ''' <param name="objDataTable">DataTable Recuperada Da Leitura Da SqlString</param>
        ''' <param name="GC">SqlString</param>
        ''' <param name="TableName">Nome Da DataTable</param>
        ''' <returns>True Para Retorno De Dados, False Para Ausência Dos Mesmos</returns>
        Public Function LerSql(ByRef objDataTable As DataTable, ByVal GC As GenericCommand, _
                               ByVal TableName As String) As Boolean

            Dim retorno As Boolean = False

            Try
                Select Case cDataBaseMode
                    Case "P"
                        retorno = False
                    Case "S"
                        Dim SqlCMD As New SqlClient.SqlCommand
                        If FillSqlCommand(SqlCMD, GC, True) Then retorno = SqlServerFunctions.LerSql(objDataTable, SqlCMD, TableName)
                End Select

            Catch oExcept As Threading.ThreadAbortException
                Throw oExcept
            Catch ex As Exception
                Throw New Exception("Erro Lersql" & vbCrLf & ex.Message)
            End Try


            'Retorna O Evento De Leitura
            Return retorno

        End Function
#End Region 'Fim - LerSql
#Region "               UnicaLeituraSql"
        ''' <summary>
        ''' Faz Uma Leitura Em Uma Sql String
        ''' </summary>
        ''' <param name="objDataReader">SqlDataReader</param>
        ''' <param name="objConexao">SqlConnection</param>
        ''' <param name="CommandString">Sql String</param>
        Public Function UnicaLeituraSql(ByRef objDataReader As SqlClient.SqlDataReader, _
                                        ByRef objConexao As SqlClient.SqlConnection, _
                                        ByVal CommandString As String) As Boolean

            Dim objcmd As New SqlClient.SqlCommand(CommandString, objConexao)

            Try
                objDataReader = objcmd.ExecuteReader()
            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As Exception
                Throw New Exception("Erro UnicaLeituraSql" & vbCrLf & ex.Message)
            End Try

        End Function
#End Region 'Fim - UnicaLeituraSql
#Region "               - Métodos Privados -"
#Region "                       FillSqlCommand"

        ''' <summary>
        ''' Configura Um Objeto SqlClient.SqlCommand
        ''' </summary>
        ''' <param name="SqlCMD">Objeto SqlClient.SqlCommand (representa uma string SQL) a ser configurado</param>
        ''' <param name="GC">Classe GenericCommand</param>
        Private Function FillSqlCommand(ByRef SqlCMD As SqlClient.SqlCommand, ByVal GC As GenericCommand, _
        Optional ByVal bTimer As Boolean = True) As Boolean

            Dim iParam As Integer
            Dim objParam As New SqlClient.SqlParameter
            Try

                SqlCMD.Connection = GC.Connection
                SqlCMD.CommandText = GC.CommandText

                'Tratamento Especial Para Fim De EOS
                If bTimer Then
                    SqlCMD.CommandTimeout = SqlCMD.Connection.ConnectionTimeout
                End If

                For iParam = 0 To GC.Parameters.Count - 1
                    objParam = New SqlClient.SqlParameter(GC.Parameters.ItemName(iParam), GC.Parameters(iParam))
                    SqlCMD.Parameters.Add(objParam)
                Next

                Return True

            Catch oExc As Threading.ThreadAbortException
                Throw oExc
            Catch ex As Exception
                Throw New Exception("Erro FillSqlCommand" & vbCrLf & ex.Message)
            End Try

        End Function

#End Region 'Fim - FillSqlCommand
#End Region 'Fim - Métodos Privados
#End Region 'Fim - Métodos (Methods)
    End Class
#End Region 'Fim - Emulador ADO 3.0 Para SQL SERVER

#Region "       Classe Compartilhada"
    ''' <summary>
    ''' Classe Compartilhada Contendo Acesso Tanto Para Métodos De SqlServer 2000 Quanto Para SqlServer 2008
    ''' </summary>
    Private Class SqlServer

        Sub New()

        End Sub

#Region "           ConectaSql"
        ''' <summary>
        ''' Use "ConnectaSql" For In Use
        ''' </summary>
        ''' <param name="objConexao">SqlClient.SqlConnection:
        ''' String De Conexão Para O Provider MSDASQL E SqlClient</param>
        ''' <param name="dadosHost">objCrial.Host: Define Host,Port,User,Password,DataBase,iTimer</param>
        ''' <returns>True=Retorna Conexão Realizada Com Sucesso.</returns>
        Public Function ConectaSql(ByRef objConexao As System.Data.SqlClient.SqlConnection, _
                                   ByVal dadosHost As Object, _
                                   Optional ByVal bDispMSG As Boolean = True) As Boolean

            Dim objAux As New Auxiliares.Auxiliar
            Dim retorno As Boolean = False

            Try

                objConexao = New SqlClient.SqlConnection

                objConexao.ConnectionString = "DATA SOURCE=" & dadosHost.IP & "; " & _
                                              "Initial Catalog=" & dadosHost.DB & "; " & _
                                              "User ID=" & dadosHost.UID & "; " & _
                                              "PassWord=" & dadosHost.PassWord & "; " & _
                                              "MultipleActiveResultSets=true" & "; " 'COLOCAR NA CONEXÃO (1429)

                'TIMEOUT
                If objAux.IXROVELStrToInt(dadosHost.TimeOut.Trim) > 0 Then
                    objConexao.ConnectionString &= "Connection TimeOut=" & dadosHost.TimeOut.Trim & "; "
                Else
                    objConexao.ConnectionString &= "Connection TimeOut=30; "
                End If

                objConexao.Open()
                retorno = (objConexao.State = ConnectionState.Open)

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex1 As SqlClient.SqlException
                'Erro Pré-Definido:
                If bDispMSG Then _
                MessageBox.Show(ex1.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Catch ex As Exception
                If bDispMSG Then _
                MessageBox.Show(ex.Message, "Erro ConectaSql", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Finally
                'Retorna O Evento De Conexão Com O Banco De Dados
                ConectaSql = retorno

            End Try


        End Function

        ''' <summary>
        ''' Use "Connect" For Not In Use
        ''' </summary>
        ''' <param name="objConexao">
        ''' SqlClient.SqlConnection:
        ''' String De Conexão Para O Provider MSDASQL E SqlClient</param>
        ''' <param name="hostString">Host</param>
        ''' <param name="bancoDadosString"> DataBase</param>
        ''' <param name="userString">User</param>
        ''' <param name="passwordString">SenhaUsuario</param>
        ''' <param name="sPorta">Porta</param>        
        ''' <param name="AttachDb"> Default = String.Empty
        ''' Arquivo Do Banco De Dados A Ser Anexado Quando Não For Informado O Nome Do Banco De Dados</param>
        ''' <param name="tabelaInicial"> Default = String.Empty</param>
        ''' <param name="securityState"> Default = True
        ''' True=Não Pede Senha E Nome Para Conexão, False=Pede Senha E Nome Para Conexão</param>
        ''' <param name="connectTimeOut"> Default = 30
        ''' Tempo Em Segundos De Para Esperar Até Que Uma Solicitação De Conexão Tenha Se Completado</param>
        ''' <param name="userInstance"> Default = True
        ''' True=Especifica Que A Conexão Seja Feita Com Uma Instância De Usuário No Tempo De Execução
        ''' A Partir De Um Local Seguro, False=Não Cria Instância De Usuário </param>
        ''' <returns>True=Retorna Conexão Realizada Com Sucesso. False=Falha Na Conexão Com A Base De Dados.</returns>
        Public Function ConnectaSql(ByRef objConexao As SqlClient.SqlConnection, ByVal hostString As String, _
                                    ByVal bancoDadosString As String, ByVal userString As String, _
                                    ByVal passwordString As String, ByVal sPorta As String, _
                                    Optional ByVal AttachDb As String = "", _
                                    Optional ByVal tabelaInicial As String = "", _
                                    Optional ByVal securityState As String = "True", _
                                    Optional ByVal connectTimeOut As String = "30", _
                                    Optional ByVal userInstance As String = "True") As Boolean
            Dim sHost As String = String.Empty

            Try
                Try
                    If sPorta <> String.Empty Then
                        sHost = hostString & "," & Convert.ToInt32(sPorta)
                    Else
                        sHost = hostString
                    End If
                Catch ex2 As Exception
                    sHost = hostString
                End Try

                If objConexao IsNot Nothing Then
                    'Criação Da String De Conexão Caso Seja Informado O Nome Do Banco De Dados 
                    If bancoDadosString = String.Empty Then
                        objConexao.ConnectionString = "DATA SOURCE=" & sHost & ";" & _
                                                      "ATTACHDBFILENAME=" & AttachDb & ";" & _
                                                      "User ID=" & userString & ";" & _
                                                      "Password=" & passwordString & ";" & _
                                                      "INTEGRATED SECURITY=" & securityState & ";" & _
                                                      "CONNECT TIMEOUT=" & connectTimeOut & ";" & _
                                                      "USER INSTANCE=" & userInstance
                    Else
                        objConexao.ConnectionString = "DATA SOURCE=" & sHost & ";" & _
                                                      "User ID=" & userString & ";" & _
                                                      "Password=" & passwordString & ";" & _
                                                      "Initial Catalog=" & bancoDadosString & ";" & _
                                                      "INTEGRATED SECURITY=" & securityState & ";" & _
                                                      "CONNECT TIMEOUT=" & connectTimeOut & ";" & _
                                                      "USER INSTANCE=" & userInstance
                    End If

                    objConexao.ConnectionString &= ";MultipleActiveResultSets=true;"

                    'Abertura Da Conexão Pela Variável
                    objConexao.Open()
                    Return (objConexao.State = ConnectionState.Open)
                End If



            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As Exception
                Throw New Exception("Erro ConnectaSql" & vbCrLf & ex.Message)
            End Try

        End Function
#End Region 'Fim - Conexões E Transações
#Region "           DesconectaSql"
        ''' <summary>
        ''' Realiza A Desconexão Com O Servidor
        ''' </summary>
        ''' <param name="objConexao">objConexao Do Tipo SqlClient.SqlConnection</param>
        Public Function DesconectaSql(ByRef objConexao As SqlClient.SqlConnection) As Boolean

            Try
                If objConexao IsNot Nothing Then _
                    objConexao.Close() : Return True Else Return False

            Catch oExcept As Threading.ThreadAbortException
                Throw oExcept
            Catch ex As Exception
                Throw New Exception("Erro DesconectaSql" & vbCrLf & ex.Message)
            End Try


        End Function

#End Region 'Fim - DesconectaSql
#Region "           ExecSqlNonQuery"
        Public Function ExecSqlNonQuery(ByVal SqlCMD As SqlClient.SqlCommand, _
        ByVal bMostraMsg As Boolean, Optional ByVal bQtdRow As Boolean = False, _
        Optional ByVal bTransaction As Boolean = True) As Boolean

            Dim nRowsAffected As Integer = 0
            ExecSqlNonQuery = False

            Try

                If SqlCMD.Connection.State = ConnectionState.Open Then
                    If bTransaction Then _
                        SqlCMD.Transaction = SqlCMD.Connection.BeginTransaction
                    nRowsAffected = SqlCMD.ExecuteNonQuery()
                    If bTransaction Then _
                        SqlCMD.Transaction.Commit()
                    ExecSqlNonQuery = True
                Else
                    ExecSqlNonQuery = False
                End If

                If bQtdRow Then

                    If nRowsAffected >= 1 Then
                        ExecSqlNonQuery = True
                    Else
                        ExecSqlNonQuery = False
                    End If
                End If

                SqlCMD.Dispose()

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ExcSQL As SqlClient.SqlException
                If ExcSQL.Number = 9002 Then
                    MessageBox.Show("Espaço Insulficiente No Banco De Dados." & vbCrLf & ExcSQL.Message, "Erro ExecSqlNonQuery", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                If SqlCMD.Transaction IsNot Nothing Then _
                    SqlCMD.Transaction.Rollback()
                ExecSqlNonQuery = False
                Throw ExcSQL
            Catch ex As Exception
                If bTransaction Then
                    If SqlCMD.Transaction IsNot Nothing Then _
                        SqlCMD.Transaction.Rollback()
                End If
                ExecSqlNonQuery = False
                Throw New Exception("Erro ExecSqlNonQuery" & vbCrLf & ex.Message)
            End Try

        End Function
#End Region 'Fim - ExecSqlNonQuery
#Region "           LerSql"
        ''' <summary>
        ''' Lê Uma Sql String Retornando Um DataTable, Utiliza SqlConnection
        ''' </summary>
        ''' <param name="objDataTable">DataTable Recuperada Da Leitura Da SqlString</param>
        ''' <param name="objConexao">SqlConnection Usada Na Leitura</param>
        ''' <param name="CommandString">SqlString</param>
        ''' <param name="TableName">Nome Da DataTable</param>
        ''' <returns>True Para Retorno De Dados, False Para Ausência Dos Mesmos</returns>
        Public Function LerSql(ByRef objDataTable As DataTable, ByRef objConexao As SqlClient.SqlConnection, _
                               ByVal CommandString As String, ByVal TableName As String) As Boolean

            Dim retorno As Boolean = False
            Dim dataAdapter As SqlClient.SqlDataAdapter

            dataAdapter = New SqlClient.SqlDataAdapter(CommandString, objConexao)

            Try
                'Le SqlString Completa Na DataTable

                If objDataTable Is Nothing Then _
                    objDataTable = New DataTable

                objDataTable.TableName = TableName

                'Utiliza O DataAdapter Para Preencher A DataTable De Acordo Com A SqlString
                retorno = (objConexao.State = ConnectionState.Open AndAlso _
                             dataAdapter.Fill(objDataTable) > 0)

                'Libera O DataAdapter
                dataAdapter.Dispose()

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As SqlClient.SqlException
                If ex.Number = 9002 Then
                    MessageBox.Show("Espaço Insulficiente No Banco De Dados." & vbCrLf & ex.Message, "Erro LerSql", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Throw ex
            Catch ex2 As Exception
                Throw New Exception("Erro LerSql" & vbCrLf & ex2.Message)
            End Try

            'Retorna O Evento De Leitura
            Return retorno

        End Function
        ''' <summary>
        ''' Lê Um DataSet Através De Um SqlCommand
        ''' </summary>
        ''' <param name="objDataTable">DataSet A Ser Preenchido Com Os Dados</param>
        ''' <param name="SqlCommand">SqlCommand</param>
        ''' <param name="TableName">Nome Da DataSet</param>
        ''' <returns>True=Algum Dado Foi Encontrado E Retornado</returns>
        Public Function LerSqlset(ByRef objDataTable As DataSet, ByVal SqlCommand As System.Data.SqlClient.SqlCommand, _
                               ByVal TableName As String) As Boolean

            Dim retorno As Boolean = False
            Dim dataAdapter As New System.Data.SqlClient.SqlDataAdapter(SqlCommand)
            Dim bStarted As Boolean = False

            Try

                'Inicia Flag Para Controlar O Preenchimento Da DataTable Ou Inicialização Da Mesma
                If objDataTable Is Nothing Then
                    objDataTable = New DataSet
                    bStarted = True
                ElseIf objDataTable.Tables.Count = 0 Then
                    bStarted = True
                End If

                'Preenche O DataSet Com Os Dados Retornados Da Query SQL 

                '**Perigo de Loop Infinito. A Instrução objDAtaTable.DataSetName = TableName deve ser a primeira instruçao depois de 
                'lançar o novo DataTable. Deve ser assim para ficar compativel com as outras instruçoes Fill (exceto LerSql proc e Zdsql 
                'que nao usam o campo Dataset name para testar se o objeto é null).
                '***************************************************************************************************************************

                objDataTable.DataSetName = TableName

                retorno = dataAdapter.Fill(objDataTable) > 0

                'Caso Não Tenha Retornado nada, verificar se existem tabelas já carregadas com dados.
                If Not retorno Then
                    If bStarted AndAlso objDataTable.Tables.Count > 0 Then
                        For i As Integer = 0 To objDataTable.Tables.Count - 1
                            If (objDataTable.Tables(i).Rows.Count > 0) Then
                                retorno = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As SqlClient.SqlException
                If ex.Number = 9002 Then
                    MessageBox.Show("Espaço Insulficiente No Banco De Dados." & vbCrLf & ex.Message, "Erro LerSqlset", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Throw ex
            Catch ex2 As Exception
                Throw New Exception("Erro LerSql" & vbCrLf & ex2.Message)
            End Try

            Return retorno 'Retorna O Resultado Do Evento De Leitura

        End Function

        ''' <summary>
        ''' Lê Um DataTable Através De Um SqlCommand
        ''' </summary>
        ''' <param name="objDataTable">DataTable A Ser Preenchida Com Os Dados</param>
        ''' <param name="SqlCommand">SqlCommand</param>
        ''' <param name="TableName">Nome Da DataTable</param>
        ''' <returns>True=Algum Dado Foi Encontrado E Retornado</returns>
        Public Function LerSql(ByRef objDataTable As DataTable, ByVal SqlCommand As System.Data.SqlClient.SqlCommand, _
                               ByVal TableName As String) As Boolean

            Dim retorno As Boolean = False
            Dim dataAdapter As New SqlClient.SqlDataAdapter(SqlCommand)

            Try
                'Le SqlString Completa Na DataTable

                If objDataTable Is Nothing Then _
                    objDataTable = New DataTable

                objDataTable.TableName = TableName

                'Utiliza O DataAdapter Para Preencher A DataTable De Acordo Com A SqlString
                retorno = (dataAdapter.Fill(objDataTable) > 0)

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As SqlClient.SqlException
                If ex.Number = 9002 Then
                    MessageBox.Show("Espaço Insulficiente No Banco De Dados." & vbCrLf & ex.Message, "Erro LerSql", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Throw ex
            Catch ex2 As Exception
                Throw New Exception("Erro LerSql" & vbCrLf & ex2.Message)
            End Try


            'Retorna O Evento De Leitura
            Return retorno

        End Function
#End Region 'Fim - LerSql
#Region "           ApenasLeituraSql"
        ''' <summary>
        ''' Faz Uma Leitura Em Uma Sql String
        ''' </summary>
        ''' <param name="objDataReader">SqlDataReader</param>
        ''' <param name="objConexao">SqlConnection</param>
        ''' <param name="CommandString">Sql String</param>
        Public Function ApenasLeituraSql(ByRef objDataReader As SqlClient.SqlDataReader, _
                                         ByRef objConexao As SqlClient.SqlConnection, _
                                         ByVal CommandString As String) As Boolean

            Dim objcmd As New SqlClient.SqlCommand(CommandString, objConexao)

            Try
                'inicia transacao
                objcmd.Transaction = objcmd.Connection.BeginTransaction()

                'realiza leitura em uma sql string
                objDataReader = objcmd.ExecuteReader()

                'confirma alteracao
                objcmd.Transaction.Commit()

            Catch ex As Exception

                'descarta leitura
                If objcmd.Transaction IsNot Nothing Then objcmd.Transaction.Rollback()

            End Try

        End Function
#End Region 'Fim - ApenasLeituraSql
    End Class
#End Region 'Fim - Classe Compartilhada
#End Region 'Fim - SQL

#Region "   GENERIC SQL"
    ''' <summary>
    ''' Classe Generica Para Acesso Ao SQL Server 2000 OU SQL Server 2008
    ''' </summary>
    Public Class GenericSql
#Region "           * ATRIBUTOS (FIELDS) *"
        Dim SqlFunctions As New SqlServer
        Dim cDataBaseMode As Char = "S"
#End Region 'Fim - Atributos

#Region "           * CONSTRUTORES *"
        Sub New()
        End Sub

        ''' <summary>The program's open connection to the store's database (GenericCommand.GenericConnection).</summary>
        Public ReadOnly Property DBS() As Object
            Get
                Return GenericCommand.GenericConnection
            End Get
        End Property
#End Region 'Fim - Construtores

#Region "           * MÉTODOS *"
#Region "               GenericConnect"
        ''' <summary>
        ''' Conexão Genérica
        ''' </summary>
        ''' <param name="Cn">Objeto De Conexão (SqlClient.SqlConnection)</param>
        ''' <param name="dadosHost">Objeto A Partir De Uma Leitura Do Arquivo AUTOMAT.INI Com Dados Complementares Para Conexão</param>
        ''' <returns>True Para Conexão Realizada Com Sucesso</returns>
        Public Function GenericConnect(ByRef Cn As Object, _
                                       ByVal dadosHost As Object, _
                                       Optional ByVal bDispMsg As Boolean = True _
                                       , Optional ByVal bRede As Boolean = True) As Boolean

            Dim sError As String = New String(ControlChars.NullChar, 0)
            Dim bDbfOk As Boolean = False

            Try

                GenericConnect = False

                If Not bRede Then
                    bDbfOk = True
                Else
                    bDbfOk = ADOSeven.IsConnectedToInternet( _
                                    dadosHost.IP, True, sError)
                End If

                If bDbfOk Then

                    Select Case cDataBaseMode
                        Case "P"
                            GenericConnect = False
                        Case "S"
                            Cn = New SqlClient.SqlConnection
                            GenericConnect = SqlFunctions.ConectaSql(Cn, dadosHost, bDispMsg)
                    End Select

                End If

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As Exception
                Throw New Exception("Erro GenericConnect" & vbCrLf & ex.Message)
            End Try


        End Function

        ''' <summary>
        ''' Conexão Genérica
        ''' </summary>
        ''' <param name="Cn">Objeto De Conexão (SqlClient.SqlConnection)</param>
        ''' <param name="Host">Nome Da Máquina</param>
        ''' <param name="Port">Porta Da Máquina</param>
        ''' <param name="UID">Usuário Para Acesso Ao Data Base</param>
        ''' <param name="PWD">Senha Para Acesso Ao Data Base</param>
        ''' <param name="DataBase">Data Base A Ser Usado (Nome Da Base Real No Servidor)</param>
        ''' <param name="iTimer">Tempo Limite De Conexão Em Segundos</param>
        ''' <returns>True Para Conexão Realizada Com Sucesso</returns>
        Public Function GenericConnect(ByRef Cn As Object, ByVal Host As String, ByVal Port As Integer, _
            ByVal UID As String, ByVal PWD As String, ByVal DataBase As String, _
            ByVal iTimer As Integer, Optional ByVal bRede As Boolean = True) As Boolean

            'Variáveis De Configuração Do Drive De Aceso
            Dim sError As String = String.Empty
            Dim bDbfOk As Boolean = False

            Try

                GenericConnect = False

                If Not bRede Then
                    bDbfOk = True
                Else
                    bDbfOk = ADOSeven.IsConnectedToInternet( _
                        Host, True, sError)
                End If

                '' Necessário Para Não Conectar Até Que A Rede Seja Definitivamente Confirmada
                If bDbfOk Then

                    Select Case cDataBaseMode
                        Case "P"
                            GenericConnect = False

                        Case "S"
                            Cn = New SqlClient.SqlConnection

                            If iTimer = 0 Then iTimer = 30

                            GenericConnect = SqlFunctions.ConnectaSql(Cn, Host, _
                            DataBase, UID, PWD, "", "", "", "False", iTimer.ToString, "False")

                    End Select

                End If

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As Exception
                Throw New Exception("Erro GenericConnect" & vbCrLf & ex.Message)
            End Try

        End Function
#End Region 'Fim - GenericConnect
#Region "               GenericDisconnect"
        ''' <summary>
        ''' Desconexão Genérica
        ''' </summary>
        ''' <param name="Connection">objeto de conexão a ser fechado</param>
        Public Function GenericDisconnect(ByRef Connection As Object) As Boolean

            Try
                If Connection.State = ConnectionState.Open Then
                    Connection.close()
                End If
                GenericDisconnect = True
            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As Exception
                Throw New Exception("Erro GenericConnect" & vbCrLf & ex.Message)
            End Try

        End Function
#End Region 'Fim - GenericDisconnect
#Region "               GenericExecSqlNonQuery"
        ''' <summary>
        ''' Execução De Qualquer Objeto Que Necessite De Conexão A Nível De Acesso Singular (SQL 2000/2008)
        ''' </summary>
        ''' <param name="GC">objeto genericCommand a ser executado. </param>
        ''' <param name="bDisplayMessage">Apresenta Problemas E Erros (True=Padrão, False=Omissão De Erros)</param>
        ''' <param name="bQtdRow">
        ''' True Para Exigir Que Ao Menos Um Registro Seja Afetado Pela SqlString
        ''' </param>
        ''' <returns>True Para Execução Efetuada Com Sucesso. False Para Não Afetação Do Objeto</returns>
        Public Function GenericExecSqlNonQuery(ByVal GC As GenericCommand, _
        Optional ByVal bDisplayMessage As Boolean = True, Optional ByVal bQtdRow As Boolean = False, _
        Optional ByVal bTimer As Boolean = True, Optional ByVal bTransaction As Boolean = True) As Boolean

            Try
                GenericExecSqlNonQuery = False

                Select Case cDataBaseMode
                    Case "P"
                        GenericExecSqlNonQuery = False

                    Case "S"
                        Dim SqlCMD As New SqlClient.SqlCommand

                        If FillSqlCommand(SqlCMD, GC, bTimer) Then _
                            GenericExecSqlNonQuery = SqlFunctions.ExecSqlNonQuery(SqlCMD, bDisplayMessage, bQtdRow, bTransaction)
                End Select


            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch Ex_2 As SqlClient.SqlException
                GenericExecSqlNonQuery = False
                Throw Ex_2
            Catch ex As Exception
                Throw New Exception("Erro GenericConnect" & vbCrLf & ex.Message)
            End Try

        End Function
#End Region 'Fim - GenericExecSqlNonQuery
#Region "               GenericReadSql"
        ''' <summary>
        ''' Leitura GENÉRICA DE TABELA USANDO SQLClient.SqlCommand (SQL Server 7/2000/2008)
        ''' </summary>
        ''' <param name="Table">Tabela A Ser Lida</param>
        ''' <param name="GC">Comando A Ser Lido E Executado</param>
        ''' <param name="TableName">Nome Que Será Usado Para A DataTable C/ Os Dados Do Comando 
        ''' (Não Deve Possuir Espaços, Etc.)</param>
        ''' <returns>True Para Leitura Obtida, False Para Ausência De Dados</returns>
        Public Function GenericReadSql(ByRef Table As DataTable, ByVal GC As GenericCommand, _
        Optional ByVal TableName As String = "", _
        Optional ByRef retorno As Exception = Nothing, Optional ByVal bTimer As Boolean = True) As Boolean


            Try
                GenericReadSql = False

                Select Case cDataBaseMode
                    Case "P"
                        GenericReadSql = False

                    Case "S"
                        Dim SqlCMD As New SqlClient.SqlCommand
                        If FillSqlCommand(SqlCMD, GC, bTimer) Then _
                            GenericReadSql = SqlFunctions.LerSql(Table, SqlCMD, TableName)
                End Select

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex2 As SqlClient.SqlException
                Throw ex2
            Catch ex3 As Exception
                Throw New Exception("Erro GenericReadSql" & vbCrLf & ex3.Message)
            End Try


        End Function


        ''' <summary>
        ''' Leitura GENÉRICA DE TABELA USANDO SQLClient.SqlCommand (SQL Server 7/2000/2008)
        ''' LERSQLSET é USADO DENTRO DO CÓDIGO
        ''' </summary>
        ''' <param name="Table">DataSet A Ser Lido</param>
        ''' <param name="GC">Comando A Ser Lido E Executado</param>
        ''' <param name="TableName">Nome Que Será Usado Para O DataSet C/ Os Dados Do Comando 
        ''' (Não Deve Possuir Espaços, Etc.)</param>
        ''' <returns>True Para Leitura Obtida, False Para Ausência De Dados</returns>
        Public Function GenericReadSql(ByRef Table As DataSet, ByVal GC As GenericCommand, _
        Optional ByVal TableName As String = "", _
        Optional ByRef retorno As Exception = Nothing, Optional ByVal bTimer As Boolean = True) As Boolean


            Try
                GenericReadSql = False

                Select Case cDataBaseMode
                    Case "S"
                        'NO SQLSERVER
                        Dim SqlCMD As New SqlClient.SqlCommand
                        If FillSqlCommand(SqlCMD, GC, bTimer) Then _
                            GenericReadSql = SqlFunctions.LerSqlset(Table, SqlCMD, TableName)
                End Select


            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex3 As SqlClient.SqlException
                Throw ex3
            Catch ex3 As Exception
                Throw New Exception("Erro GenericReadSql" & vbCrLf & ex3.Message)
            End Try


        End Function

#End Region 'Fim - GenericReadSql
#Region "               - Não Afetos Ao Usuário MÉTODOS Privados -"
#Region "                       FillSqlCommand"
        ''' <summary>
        ''' Configura Um Objeto SqlClient.SqlCommand (SQL SERVER 7/2000/2008)
        ''' </summary>
        ''' <param name="SqlCMD">Objeto SqlClient.SqlCommand (representa uma string SQL) a ser configurado</param>
        ''' <param name="GC">(representa uma string SQL)</param>
        ''' <param name="bTimer">True Usa O Tempo Limite Configurado, False Usa Tempo Ilimitado</param>
        ''' <returns>True=objeto preenchido com sucesso</returns>
        Private Function FillSqlCommand(ByRef SqlCMD As SqlClient.SqlCommand, ByVal GC As GenericCommand, _
        Optional ByVal bTimer As Boolean = True) As Boolean

            Dim iParam As Integer
            Dim objParam As New SqlClient.SqlParameter

            Try

                SqlCMD.Connection = GC.Connection
                SqlCMD.CommandText = GC.CommandText

                'Tratamento Especial Para Fim De EOS
                If bTimer Then

                    If Auxiliares.Auxiliar._iTimer = 0 Then

                        SqlCMD.CommandTimeout = SqlCMD.Connection.ConnectionTimeout()
                    Else

                        SqlCMD.CommandTimeout = Auxiliares.Auxiliar._iTimer

                    End If

                Else
                    SqlCMD.CommandTimeout = 0
                End If

                For iParam = 0 To GC.Parameters.Count - 1

                    objParam = New SqlClient.SqlParameter(GC.Parameters.ItemName(iParam), _
                                                          GC.Parameters(iParam))
                    SqlCMD.Parameters.Add(objParam)

                Next iParam

                Return True

            Catch objEx As Threading.ThreadAbortException
                Throw objEx
            Catch ex As Exception
                Throw New Exception("Erro FillSqlCommand" & vbCrLf & ex.Message)
            End Try

        End Function

#End Region 'Fim - FillSqlCommand
#End Region 'Fim - Métodos Privados
#End Region 'Fim - Métodos

#Region "           * THREAD ENABLED FUNCTIONS *"
#Region "               - THGenericExecSqlNonQuery"


        ''' <summary>
        ''' Obsoleta. Novo método não recebe está propriedade na classe GenericCommand.
        ''' </summary>
        Public Function THGenericExecSqlNonQuery(ByVal oCommand As GenericCommand, _
        ByVal bDisplayMessage As Boolean, _
        Optional ByVal bQtdRow As Boolean = False, _
        Optional ByVal bTimer As Boolean = True, _
        Optional ByVal bTransaction As Boolean = True) As Boolean

            THGenericExecSqlNonQuery = False

            Try


                Dim objTRD As Threading.Thread
                Dim objError As Exception

                objError = Nothing
                objTRD = New Threading.Thread(Sub()
                                                  Try
                                                      'executando dentro da thread
                                                      THGenericExecSqlNonQuery = _
                                                          GenericExecSqlNonQuery(oCommand, bDisplayMessage, bQtdRow, bTimer, bTransaction)
                                                  Catch ex As Exception
                                                      THGenericExecSqlNonQuery = False
                                                      objError = ex
                                                  End Try
                                              End Sub)

                'dispara a thread
                objTRD.Start()
                While objTRD.IsAlive
                    'aguardando a conclusão da thread
                    Threading.Thread.Sleep(500)
                    Application.DoEvents()
                End While

                objTRD = Nothing

                'dependendo do nivel do erro, é possivel que a thread
                'termine sem notificação
                'por isso, sempre devo testar a propriedade de erro
                If Not objError Is Nothing Then Throw objError

            Catch ex As Exception
                THGenericExecSqlNonQuery = False
                Throw
            End Try


        End Function
#End Region 'Fim - Métodos Emulando Os Originais (Sem Threads)
#Region "               - THGenericReadSql"
        ''' <summary>
        ''' Obsoleta. Novo método não recebe está propriedade na classe GenericCommand.
        ''' </summary>
        ''' <param name="dtDados">DataTable na qual os dados iram ser retornados</param>
        ''' <param name="oCommand">Objeto a ser executado. </param>
        ''' <param name="sTableName">somente pq eu gosto de ter nomes nas coisas</param>
        ''' <param name="retorno">objeto de erro para guardar o erro de dentro da thread</param>
        ''' <param name="bTimer">
        ''' Faz Leitura Com OU Sem Tempo De Limite De Espera. 
        ''' True Seta O Tempo De Propriedade Do Servidor.
        ''' False Seta O Tempo De Espera Em Zero Segundos.
        ''' Usado Para Leituras Com Grande Fluxo De Tempo.
        ''' </param>
        Public Function THGenericReadSql(ByRef dtDados As DataTable, ByVal oCommand As GenericCommand, ByVal sTableName As String, _
                                       Optional ByRef retorno As Exception = Nothing, _
                                       Optional ByVal bTimer As Boolean = True) As Boolean

            Dim bRTN As Boolean = False
            Dim oTable As New DataTable
            Dim oError As Exception

            Try

                Dim objTRD As Threading.Thread

                oError = Nothing
                objTRD = New Threading.Thread(Sub()
                                                  Try
                                                      'executando dentro da thread
                                                      bRTN = _
                                                      Me.GenericReadSql(oTable, oCommand, sTableName, oError, bTimer)
                                                  Catch theError As Exception

                                                      bRTN = False
                                                      oError = theError

                                                  End Try

                                              End Sub)

                'dispara a thread
                objTRD.Start()
                While objTRD.IsAlive
                    'aguardando a conclusão da thread
                    Threading.Thread.Sleep(500)
                    Application.DoEvents()
                End While

                objTRD = Nothing

                'dependendo do nível do erro, é possivel que a thread
                'termine sem notificação. por isso, sempre devo testar a propriedade de erro
                If Not oError Is Nothing Then Throw oError

                bRTN = (bRTN AndAlso oTable.Rows.Count > 0)


            Catch ex As Exception
                bRTN = False 'último teste e tratamento de erro
                oTable = New DataTable
                Throw
            Finally
                dtDados = oTable
                retorno = oError
            End Try

            Return bRTN

        End Function
#End Region 'Fim - Métodos Emulando Os Originais (Com Threads)
#End Region 'Fim - THREAD ENABLED FUNCTIONS

        ''' <summary>The table read as GenericReadSql(DataTable) reads it, for callers that name its type.</summary>
        Public Function GenericReadSql(Of T As DataTable)(ByRef Table As T, ByVal GC As GenericCommand,
        Optional ByVal TableName As String = "", Optional ByRef retorno As Exception = Nothing, Optional ByVal bTimer As Boolean = True) As Boolean
            Dim dtTabela As DataTable = Table
            GenericReadSql = Me.GenericReadSql(dtTabela, GC, TableName, retorno, bTimer)
            Table = CType(dtTabela, T)
        End Function

    End Class
#End Region 'Fim - GENERIC SQL

#End Region 'Fim - Membros

End Class
