/*
 * Drives a fingerprint reader: the model set in online.ini picks a ControliD or Nitgen class, and
 * Executar enrolls or identifies through it. Executar passes the file, user and form to that class
 * and copies back the user, status code and message. Admin and Status read and write static fields
 * of clsPublicas, so every instance shares them. IniciarDados resets that shared status and this
 * instance's messages, and Executar calls it before each reader run.
 */
using System;
using System.IO;
using System.Windows.Forms;
using clsControliD;
using ZENDABEX;

namespace Digitalizador
{
    // Fachada do leitor de digitais: o modelo configurado em online.ini ([Digitalizador] Modelo)
    // escolhe o leitor, e Executar faz nele a Funcao pedida.
    public class Digital
    {
        private String _Modelo;

        public Digital()
        {
            _Modelo = "";
            // The model is read only here, so Ativo and Executar keep this value for the life of
            // the instance.
            Auxiliares.Publicas.objINI.VarIni("Digitalizador", "Modelo", ref _Modelo, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");
            Funcao = "";
            FileDB = "";
            Terminal = "";
            Usuario = "";
            IniciarDados();
        }

        #region Propriedades
        public Form Tela { get; set; }
        public String Funcao { get; set; }
        public String FileDB { get; set; }
        public String Terminal { get; set; }
        public String Usuario { get; set; }
        public String MsgErro { get; private set; }
        public String CdStatus { get; private set; }

        public Boolean Admin
        {
            get { return clsPublicas._Admin; }
            set { clsPublicas._Admin = value; }
        }

        public clsPublicas.eStatus Status
        {
            get { return clsPublicas._Status; }
        }

        // Ha leitor quando um modelo esta configurado.
        public Boolean Ativo
        {
            // A model made only of spaces counts as having no reader.
            get { return !string.IsNullOrEmpty(_Modelo.Trim()); }
        }
        #endregion

        public void Executar()
        {
            Boolean bRet = false;
            // Any other Funcao, including an empty one, leads to identification. The comparison is
            // case-sensitive.
            Boolean bCadastrar = Funcao == clsPublicas.eFuncoes.Cadastrar.ToString();
            // With no FileDB set, Digitais.fdb in the current directory is used.
            String sFile = string.IsNullOrEmpty(FileDB) ? Path.Combine(Environment.CurrentDirectory, "Digitais.fdb") : FileDB;

            // The reset comes first so that status and messages from an earlier call do not
            // survive into this one.
            IniciarDados();
            switch (StrToEnumDigitalizadores(_Modelo))
            {
                case clsPublicas.eDigitalizadores.CONTROLID:
                    iDBio oBio = new iDBio();
                    oBio.Tela = Tela;
                    oBio.FileDB = sFile;
                    oBio.Modelo = _Modelo;
                    oBio.Usuario = Usuario;
                    bRet = bCadastrar ? oBio.Cadastrar() : oBio.Identificar();
                    // The reader may change the user: identification hands back the person it
                    // found.
                    Usuario = oBio.Usuario;
                    CdStatus = oBio.CdStatus;
                    MsgErro = oBio.MsgErro;
                    break;
                case clsPublicas.eDigitalizadores.NITGEN:
                    clsNETGIN oNet = new clsNETGIN();
                    oNet.FileDB = sFile;
                    oNet.Modelo = _Modelo;
                    oNet.Dados = Usuario;
                    bRet = bCadastrar ? oNet.Cadastrar() : oNet.Identificar();
                    Usuario = oNet.Dados;
                    // MsgErro do leitor vem como "codigo|descricao".
                    String sMsg = oNet.MsgErro ?? "";
                    // For example, "5|Falha" gives CdStatus "5" and MsgErro "Falha". With no bar,
                    // IndexOf returns -1, so CdStatus stays empty and MsgErro is the whole text.
                    CdStatus = sMsg.Contains("|") ? sMsg.Substring(0, sMsg.IndexOf('|')) : "";
                    MsgErro = sMsg.Substring(sMsg.IndexOf('|') + 1);
                    break;
                default:
                    CdStatus = "-11";
                    MsgErro = "Digitalizador Nao Localizado (" + _Modelo.Trim() + ")";
                    break;
            }

            // Only identification adjusts the shared status. Success sets OK, and NoIDs left by
            // the reader becomes NaoCadastrado. Enrollment leaves the status as the reader set it.
            if (!bCadastrar)
            {
                if (bRet)
                    clsPublicas._Status = clsPublicas.eStatus.OK;
                else if (clsPublicas._Status == clsPublicas.eStatus.NoIDs)
                    clsPublicas._Status = clsPublicas.eStatus.NaoCadastrado;
            }
        }

        public void IniciarDados()
        {
            clsPublicas._Status = clsPublicas.eStatus.None;
            MsgErro = "";
            CdStatus = "";
        }

        private clsPublicas.eDigitalizadores StrToEnumDigitalizadores(String sDigitalizadores)
        {
            try
            {
                // The match ignores case, so "controlid" gives CONTROLID. An empty or unknown name
                // throws and becomes DEFAULT, which Executar sends to its not-found branch.
                return (clsPublicas.eDigitalizadores)Enum.Parse(typeof(clsPublicas.eDigitalizadores), sDigitalizadores, true);
            }
            catch (Exception)
            {
                return clsPublicas.eDigitalizadores.DEFAULT;
            }
        }
    }
}
