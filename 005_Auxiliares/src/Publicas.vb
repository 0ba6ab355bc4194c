Imports System.ComponentModel

''' <summary>
''' What the parts share at run time: the helper objects, the company row and the data folders,
''' and the code lists whose member descriptions are the codes stored in the tables.
''' </summary>
Public Module Publicas

    ''' <summary>Terminal codes of TB_TEF; each member's description is its COD_TEF.</summary>
    Public Enum enumTEF
        <Description("V")> ConvCard
        <Description("P")> VPOSPIX
    End Enum

    ''' <summary>Platform codes of TB_ECOMMERCE_CONFIG; each member's description is its COD_ECOMMERCE.</summary>
    Public Enum enumeCommerce
        <Description("")> eNaoInformado
        ' The platforms the e-commerce part (014) integrates; the codes are this program's own.
        <Description("01")> eMagento2
        <Description("02")> eNuvemShop
        <Description("03")> eVtex
        <Description("04")> eEsealshirts
        <Description("05")> eTray
        <Description("06")> eInfinite
        <Description("07")> eWoocommerce
        <Description("08")> eYapay
        <Description("09")> eLinxAtatacado
        <Description("10")> eShopFacil
        <Description("11")> eBlockShop
        <Description("12")> Magento
        <Description("13")> MagentoAPI
        <Description("14")> VTEX
        <Description("15")> NAPP
        <Description("16")> EComPlus
        <Description("17")> FarmaciaAPP
        <Description("18")> RAPPI
        <Description("19")> iFoodMercado
        <Description("20")> WEBFarmas
        <Description("21")> ePadoca
        <Description("22")> Entretela
        <Description("23")> Avanti
        <Description("24")> Bling
        <Description("25")> CORREIOS
        <Description("26")> enuCorreios
        <Description("27")> enuSmartEnvios
    End Enum

    ' Window messages and class styles the forms handle.
    Public Const WM_SYSCOMMAND As Integer = &H112
    Public Const SC_MINIMIZE As Integer = &HF020
    Public Const CS_NOCLOSE As Integer = &H200

    Public objAUX As New Auxiliar
    Public objSTR As New SStrings
    Public objINI As New ClassINI
    Public objDATA As New Data
    ' Set while the checkout closes every open screen on ESC (004).
    Public _bPopKeyAll As Boolean
    ''' <summary>The program's trace file.</summary>
    Public objLogERR As New LogSistema
    ''' <summary>The folder of the shared settings files (7shop.ini and the like), ending in "\"; empty means the working folder.</summary>
    Public sWinDir As String = String.Empty
    ''' <summary>The row of the store in TB_EMPRESAS, once it is read.</summary>
    Public drEmpresa As DataRow
    Public sPathDBF As String = String.Empty

    ''' <summary>Points the data folder at sCaminho.</summary>
    Public Sub Ambiente(ByVal sCaminho As String)
        sPathDBF = sCaminho
        objAUX.AjeitaPath(sPathDBF, "\")
    End Sub

    ''' <summary>The member's Description, or its name when it has none.</summary>
    Public Function EnumDescription(ByVal eValor As [Enum]) As String
        Return eValor.GetDescriptionAttributeOrName()
    End Function

    ''' <summary>The partner ERPs the integration reaches; each name heads its settings section ("Nexus_Integracao_ERP").</summary>
    Public Enum enumERPParceiros
        Nexus
    End Enum

    ''' <summary>
    ''' One file over FTP: "A" sends sArquivo into the folder sHost, "B" brings the file of the same name
    ''' from sHost into sArquivo, "C" deletes that file on the server. sHost is the server address with
    ''' its folder ("ftp://" is added when missing); bPassivo sets passive mode. False, with the
    ''' server's answer shown, when the transfer fails.
    ''' </summary>
    Public Function FtpFile(ByVal sTipo As String, ByVal sHost As String, ByVal sUsuario As String, ByVal sSenha As String, ByVal sArquivo As String, ByVal bPassivo As Boolean) As Boolean
        Try
            Dim sRemoto As String = ("" & sHost).Trim
            If sRemoto.IndexOf("://") < 0 Then sRemoto = "ftp://" & sRemoto
            objAUX.AjeitaPath(sRemoto, "/")
            Dim oPedido As Net.FtpWebRequest = CType(Net.WebRequest.Create(sRemoto & IO.Path.GetFileName(sArquivo)), Net.FtpWebRequest)
            oPedido.Credentials = New Net.NetworkCredential(sUsuario, sSenha)
            oPedido.UsePassive = bPassivo
            oPedido.UseBinary = True
            oPedido.KeepAlive = False
            Select Case sTipo.ToUpper
                Case "A"
                    oPedido.Method = Net.WebRequestMethods.Ftp.UploadFile
                    Dim aDados() As Byte = IO.File.ReadAllBytes(sArquivo)
                    Using oEnvio As IO.Stream = oPedido.GetRequestStream()
                        oEnvio.Write(aDados, 0, aDados.Length)
                    End Using
                    oPedido.GetResponse().Close()
                Case "B"
                    oPedido.Method = Net.WebRequestMethods.Ftp.DownloadFile
                    Using oResposta As Net.WebResponse = oPedido.GetResponse(), oArquivo As IO.FileStream = IO.File.Create(sArquivo)
                        oResposta.GetResponseStream().CopyTo(oArquivo)
                    End Using
                Case "C"
                    oPedido.Method = Net.WebRequestMethods.Ftp.DeleteFile
                    oPedido.GetResponse().Close()
                Case Else
                    Return False
            End Select
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FtpFile", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>The full name of the shared 7Shop.ini; empty until a caller sets it from sWinDir.</summary>
    Public sINISHP As String = String.Empty

    ''' <summary>The program's own Apotheke.ini in the working folder.</summary>
    Public sINIAPO As String = CurDir() & "\Apotheke.ini"

    ''' <summary>The folder of the daily and archived data files (sales, cash, notes), ending in "\"; empty means the working folder.</summary>
    Public sPathDBFE As String = String.Empty

    ''' <summary>Customer types of TB_TIPO_CLIENTE (the codes Script seeds); 1, "Normal", is the plain consumer.</summary>
    Public Enum enumTipoCliente
        Consumidor = 1
    End Enum

End Module
