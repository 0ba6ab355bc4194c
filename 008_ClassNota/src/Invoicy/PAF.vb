' Carries a flat set of registration, address, CSC, period-date and version values as a data
' contract for DataContractSerializer; it holds values only and runs no logic.
Imports System.ServiceModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace Invoicy

  ''' <summary>
  ''' Name fixes the contract name as PAF. Because no DataMember sets Order, the members are
  ''' serialized alphabetically, not in declaration order.
  ''' </summary>
  <DataContract(Name:="PAF")>
  Public Class PAF
    <DataMember> Public Property CNPJ As String
    <DataMember> Public Property EMPRESA_ID As Integer
    <DataMember> Public Property PETRO_ID As Integer
    <DataMember> Public Property xNome As String
    <DataMember> Public Property xFant As String
    <DataMember> Public Property IE As String
    <DataMember> Public Property Telefone As String
    <DataMember> Public Property xEmail As String
    <DataMember> Public Property xLgr As String
    <DataMember> Public Property nro As String
    <DataMember> Public Property xBairro As String
    <DataMember> Public Property cMun As String
    <DataMember> Public Property xMun As String
    <DataMember> Public Property UF As String
    <DataMember> Public Property CEP As String
    <DataMember> Public Property ID_CSC_Producao As String
    <DataMember> Public Property CSC_Producao As String
    <DataMember> Public Property ID_CSC_Homologacao As String
    <DataMember> Public Property CSC_Homologacao As String
    <DataMember> Public Property Ambiente As String
    <DataMember> Public Property EH_UNICO As Boolean
    ''' <summary>
    ''' DtaIni, DtaFin and dProc are DateTime value types, so they are always sent; an unset one
    ''' goes as DateTime.MinValue.
    ''' </summary>
    <DataMember> Public Property DtaIni As DateTime
    <DataMember> Public Property DtaFin As DateTime
    <DataMember> Public Property Tp_emp As Integer
    <DataMember> Public Property CodSuf As String
    <DataMember> Public Property SitEsp As String
    <DataMember> Public Property dProc As DateTime
    <DataMember> Public Property xOrgao As String
    <DataMember> Public Property nRegIAT As String
    <DataMember> Public Property nReg As String
    <DataMember> Public Property versao As String
    ''' <summary>
    ''' Unlike the Integer members, modelo can be Nothing, so an absent value is distinguishable
    ''' from 0.
    ''' </summary>
    <DataMember> Public Property modelo As System.Nullable(Of Integer)
  End Class

End Namespace
