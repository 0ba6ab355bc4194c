class clsEnumStruct
{
  /// <summary>
  /// Value type: assigning it copies all fields.
  /// </summary>
  public struct TDadosINTInvoicy
  {
    /// <summary>
    /// Caminho dos arquivos de notas a serem enviadas
    /// </summary>
    public string sPathENV;
    /// <summary>
    /// Caminho dos arquivos de retorno das operações com a SEFAZ/Invoicy
    /// </summary>
    public string sPathRES;
    /// <summary>
    /// Held as a string rather than a bool, so callers must parse it.
    /// </summary>
    public string sExibirDadosNFedeEnvio;
  }
}
