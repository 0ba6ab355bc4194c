using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

// What the integrator's processes read from the log window that runs them (TalmeVik.FormMain), and the
// entry that hands each export file to its process by the action its ID line names.
partial class clsInvoicyIntegrador
{
    /// <summary>Writes one line in the log window.</summary>
    public Action<string> onDisplayLogTarefa;
    /// <summary>The export files' text encoding, by name.</summary>
    public string EncodingFile = "ISO-8859-1";
    /// <summary>The window that owns the service's and the processes' dialogs.</summary>
    public IWin32Window formTela;
    public clsEnumStruct.TDadosINTInvoicy ttDAD;
    public ClassNota.clsInvoicy.enumIntegracao enumTpIntegracao;
    /// <summary>The ID line's action (E issue, S replacement, X void) and company code, echoed in the response file.</summary>
    string sAcao = "", sEmpCodigo = "";
    /// <summary>An event's code and sequence, written by the event response (action "4").</summary>
    string sEveCodigo = "", sEvenSeq = "";

    /// <summary>
    /// Runs the process of the export file's action and writes its response file, of the same name, in
    /// the response folder. Returns what the process returns; an unreadable file throws.
    /// </summary>
    public string Processar(string sFile)
    {
        string[] aID = (File.ReadAllLines(sFile, Encoding.GetEncoding(EncodingFile)).FirstOrDefault(l => l.Split('|')[0].Trim() == "ID") ?? "").Split('|');
        sAcao = aID.Length > 1 ? aID[1].Trim() : "";
        sEmpCodigo = aID.Length > 2 ? aID[2].Trim() : "";
        string sFileR = Path.Combine(ttDAD.sPathRES, Path.GetFileName(sFile));
        switch (sAcao)
        {
            case "S": return ProcessNFe_S(sFile, sFileR);
            case "X": return ProcessNFe_X(sFile, sFileR);
            case "E":
            case "": return ProcessNFe_E(sFile, sFileR);
            default: return "Ação Não Desenvolvida [" + sAcao + "]";
        }
    }
}
