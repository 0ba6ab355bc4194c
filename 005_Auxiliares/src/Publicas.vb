Imports System.ComponentModel

''' <summary>
''' What the parts share at run time: the helper objects, the company row and the data folders,
''' and the code lists whose member descriptions are the codes stored in the tables.
''' </summary>
Public Module Publicas

    ''' <summary>Terminal codes of TB_TEF; each member's description is its COD_TEF.</summary>
    Public Enum enumTEF
        <Description("V")> ConvCard
    End Enum

    ''' <summary>Platform codes of TB_ECOMMERCE_CONFIG; each member's description is its COD_ECOMMERCE.</summary>
    Public Enum enumeCommerce
        <Description("")> eNaoInformado
    End Enum

    ' Window messages and class styles the forms handle.
    Public Const WM_SYSCOMMAND As Integer = &H112
    Public Const SC_MINIMIZE As Integer = &HF020
    Public Const CS_NOCLOSE As Integer = &H200

    Public objAUX As New Auxiliar
    Public objSTR As New SStrings
    Public objINI As New ClassINI
    Public objDATA As New Data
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

End Module
