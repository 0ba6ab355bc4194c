/*
 * Wraps a ControliD fingerprint reader and keeps the list of enrolled templates on the reader in
 * step with a user-code scheme. Each template id is a user code with one extra final digit, the
 * finger position. Inicializar starts the library and loads the template list into _oIde, and most
 * public operations (Cadastrar, Identificar, the delete and enroll methods) build on that cache.
 * Every device call's return code passes through TratarRetorno, which fills CdStatus and MsgErro
 * for the caller. Progress text goes out through the Status delegate, and dialogs use the window
 * set in Tela as their owner.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Digitalizador;
using System.Collections.Generic;
using System.Linq;
using ControliD;

namespace clsControliD
{
    public class iDBio
    {
        /// <summary>
        /// One entry per fingerprint template. The id is the device template id: its last decimal
        /// digit is the finger position and the digits before it are the user code, so id 1234
        /// means user "123", finger 4. CarregarBase fills sdCDuser and posdedo by splitting the id
        /// that way, while RetornaIDDigital fills score and quality from a capture.
        /// </summary>
        public struct IdentifyRet
        {
            public RetCode ret;
            public Int64 id;
            public String sdCDuser;
            public Int64 posdedo;
            public Int32 score;
            public Int32 quality;
        }

        // delegate do evento da classe
        public delegate void EventoStatus(object source, string status);

        // Evento usado para alterar propriedades de qualquer controles na janela
        public EventoStatus Status;

        /// <summary>
        /// Instance used for the template operations (capture, enroll, delete, list). Init,
        /// Terminate and GetErrorMessage are called statically on CIDBio instead.
        /// </summary>
        private CIDBio _idbio;
        /// <summary>
        /// Cache of the templates on the reader, rebuilt by CarregarBase. After a load it is null,
        /// not empty, when the reader reports no templates, and callers test for null to mean "no
        /// fingerprints enrolled".
        /// </summary>
        private List<IdentifyRet> _oIde = new List<IdentifyRet>();
        
        #region Variaveis
        private String _CdStatus;
        private String _Usuario;
        /// <summary>
        /// The ".fid" file is written next to this path with its extension changed, while
        /// CarregarBase checks for the path exactly as given.
        /// </summary>
        private String _FileBD;
        private String _MsgErro;
        private String _Modelo;
        /// <summary>
        /// Owner window for the retry MessageBox in IncluirId and for the FormDigitais dialog.
        /// </summary>
        private Form _Tela;
        #endregion

        #region Metodos
        
        // Construtor da classe.
        public iDBio()
        {
            // Only creates the reader wrapper. The library is started later by Inicializar, not
            // here.
            _idbio = new ControliD.CIDBio();
            
            _CdStatus   = "";
            _Usuario    = "";
            _FileBD     = "";
            _MsgErro    = "";
            _Modelo     = "";

            // Resets the status shared through the static clsPublicas, so creating an instance
            // affects any other code reading that value.
            clsPublicas._Status = clsPublicas.eStatus.None;
        }

        // Destrutor da classe.
        ~iDBio()
        {
            try 
            {
                // Shuts the library down from the finalizer. Exceptions are swallowed because a
                // throwing finalizer would end the process.
                CIDBio.Terminate();
            }
            catch (System.Exception)
            {
            }
           
        }

        // Evento disparado pela classe
        public virtual void OnStatus(String sStatus)
        {
            // Raises the Status delegate only when a handler is assigned, so the class can run
            // with no UI attached.
            if (Status != null)
                Status(this, sStatus);
        }

        public Boolean Admin
        {
            // Write-only, and it stores the flag in the static clsPublicas rather than in this
            // instance.
            set {clsPublicas._Admin = value;}
        }

        /// <summary>
        /// The numeric return code of the last device call as text, set by TratarRetorno. It is
        /// "999999" after a caught exception, "-50" when no templates exist, or the id itself after
        /// a cancel or an invalid id.
        /// </summary>
        public String CdStatus
        {
            get {return _CdStatus;}
        }

        public String Usuario
        {
            get { return _Usuario; }
            set { _Usuario = value; }
        }

        public String FileDB
        {
            set {_FileBD = value;}
        }

        public String Modelo
        {
            set { _Modelo = value; }
        }

        public String MsgErro
        {
            get {return _MsgErro; }
        }

        public Form Tela
        {
            set {_Tela = value;}
        }

        /// <summary>
        /// Opens the maintenance dialog for the user in Usuario. The user must first pass
        /// ValidarID, then the reader must start and the cache must load. Returns false without
        /// showing anything if either step fails.
        /// </summary>
        public Boolean Cadastrar()
        {
            Boolean     bRet = false;
            
            try 
            {
                if (ValidarID(_Usuario))
                    if (Inicializar())
                    {
                        List<IdentifyRet>   oIde = null;

                        // Passes only this user's templates to the dialog. _oIde is null when the
                        // reader holds no templates, and oIde then stays null.
                        if (_oIde != null) 
                            oIde = _oIde.Where(x => x.sdCDuser == _Usuario).ToList<IdentifyRet>();
                        
                        bRet = Manutencao(oIde, _Usuario);
                    }
            }
            catch (Exception)
            {
                
                throw;
            }
            return bRet;
        }

        // Remover todos os ids da base
        public Boolean Excluir(char cFuncao='S')
        {
            Boolean     bRet    = false;
            RetCode     rcRet   = (RetCode)(-2);
            List<IdentifyRet> oid   = new List<IdentifyRet>();

            try
            {
                // 'S' starts the reader (and reloads the cache) first. Any other value assumes the
                // caller has already initialized it.
                if (cFuncao == 'S')
                    bRet = Inicializar();
                else
                    bRet = true;
                
                if (bRet) 
                {
                    bRet  = false;
                    // Clears every template on the reader, not just the current user's.
                    rcRet = _idbio.DeleteAllTemplates();
                    bRet  = TratarRetorno(rcRet);

                    // An empty list makes SalvarBase delete the ".fid" file. Because of the
                    // short-circuit, the file is left alone if the device deletion failed.
                    bRet  = bRet && SalvarBase(_FileBD, ref oid);
                    // Set to null to match CarregarBase's convention for a reader with no
                    // templates.
                    _oIde = null;
                }
                    
            }
            catch (System.Exception ex)
            {
                _CdStatus = "999999";
                _MsgErro = "clsControliD.Excluir: \n" + ex.Message;
            }

            return bRet;
        }


        // Remover os ids de um usuario da base
        public Boolean ExcluirUma(char cFuncao, String sUserId, ref List<IdentifyRet> oListIde)
        {
            // Deletes from the reader every template in oListIde whose user code matches sUserId,
            // and removes each deleted entry from the caller's list. Stops at the first failed
            // delete, so some templates may already be gone when it returns false.
            Boolean     bRet    = false;
            RetCode     rcRet   = (RetCode)(-2);

            try
            {
                if (cFuncao == 'S')
                    bRet = Inicializar();
                else
                    bRet = true;
                
                if (bRet && oListIde != null) 
                {
                    String  sTemp = "";
                    // Iterates over a copy because entries are removed from oListIde inside the
                    // loop, and removing items from the list being enumerated would throw.
                    foreach (IdentifyRet oIde in oListIde.ToList<IdentifyRet>())
                    {
                        sTemp = oIde.id.ToString();
                        // Drops the finger-position digit to get the user code, so id 1234 gives
                        // "123".
                        sTemp = sTemp.Substring(0,sTemp.Length-1);

                        // A single-digit id leaves an empty user code, and such templates are
                        // deleted for any user.
                        if (sTemp.Length < 1 || sTemp == sUserId.Trim())
                        {
                            OnStatus("Apagando ID " + _Usuario.Trim() + " !");
                            rcRet   = _idbio.DeleteTemplate(oIde.id);
                            bRet    = TratarRetorno(rcRet);
                            if (bRet)
                                oListIde.Remove(oIde);
                            
                            if (!bRet) break;
                        }
                    }
                }
                    
            }
            catch (System.Exception ex)
            {
                bRet = false;
                _CdStatus = "999999";
                _MsgErro = "clsControliD.ExcluirUma: \n" + ex.Message;
            }

            return bRet;
        }

        // Remover um id da base
        public Boolean ExcluirId(Int64 lid, ref List<IdentifyRet> oListIde)
        {
            // Deletes one template by its full id and also removes every entry with that id from
            // the caller's list. On success the return value comes from reloading _oIde from the
            // reader, which keeps the cache in step with the device.
            Boolean     bRet    = false;
            RetCode     rcRet   = (RetCode)(-2);

            try
            {
                OnStatus("Apagando ID " + lid.ToString().Trim() + " !");
                rcRet   = _idbio.DeleteTemplate(lid);
                bRet    = TratarRetorno(rcRet);
                
                if (bRet)
                {
                    if (oListIde != null)
                        oListIde.RemoveAll(x => x.id == lid);
                    
                    bRet   = CarregarBase(_FileBD, ref _oIde);
                }

            }
            catch (System.Exception ex)
            {
                bRet = false;
                _CdStatus = "999999";
                _MsgErro = "clsControliD.ExcluirId: \n" + ex.Message;
            }

            return bRet;
        }

        /// <summary>
        /// Captures a finger and asks the reader which stored template it matches. On success the
        /// struct is replaced by a new one holding id, ret, score and quality, with sdCDuser and
        /// posdedo left at their defaults.
        /// </summary>
        private Boolean RetornaIDDigital(ref IdentifyRet oidentify)
        {
            Boolean     bRet    = false;
            RetCode     rcRet   = (RetCode)(-2);

            try
            {
                // Pre-set so the caller's struct carries a failure code if the capture fails or
                // throws.
                oidentify.ret   = (RetCode)(-1);
                Int64   lId;
                Int32   iScore;
                Int32   iQuality;
                rcRet           = _idbio.CaptureAndIdentify(out lId, out iScore, out iQuality);
                bRet            = TratarRetorno(rcRet);

                if (bRet) 
                {
                    oidentify = new IdentifyRet();
                    oidentify.id        = lId;
                    oidentify.ret       = rcRet;
                    oidentify.quality   = iQuality;
                    oidentify.score     = iScore;
                }
            }
            catch (Exception ex)
            {
                _CdStatus = "999999";
                _MsgErro = "clsControliD.RetornaIDDigital: \n" + ex.Message;
            }
            
            return bRet;
        }

        /// <summary>
        /// Identifies whoever is on the reader and, on a match, sets Usuario to that template's
        /// user code. Returns true only when the captured id is found in the freshly loaded list.
        /// </summary>
        public Boolean Identificar()
        {
            Boolean             oRtn = false;
            List<IdentifyRet>   oLstIde = new List<IdentifyRet>();
            IdentifyRet         oIde;

            try
            {
                // Inicializar already reloads _oIde, and a second load fills the local list used
                // for the lookup. A null list here means the reader has no templates.
                if (Inicializar() && CarregarBase(_FileBD,ref oLstIde))
                {
                    if (oLstIde == null)
                        {
                        clsPublicas._Status = clsPublicas.eStatus.NoIDs;
                        _CdStatus = "-50";
                        _MsgErro = "[clsControliD.Identificar] \nNenhuma Digital Cadastrada";
                        }
                    else
                        {
                        
                        OnStatus("Posicione o Dedo no Leitor !");
                        oIde        = new IdentifyRet();
                        oRtn        = RetornaIDDigital(ref oIde);
                        // Publishes the capture outcome in the shared static status, whether or
                        // not a user is found afterwards.
                        clsPublicas._Status = oRtn ? clsPublicas.eStatus.DigScan : clsPublicas.eStatus.NoScan;

                        if (oRtn)
                            {
                            oRtn = false;
                            foreach (IdentifyRet item in oLstIde)
                            {
                                if (item.id == oIde.id)
                                    {
                                    _Usuario = item.sdCDuser.Trim();
                                    oRtn = true;
                                    break;
                                    }
                            }
                        }
                        else 
                            {
                                // On capture failure the code and message left by TratarRetorno
                                // are shown through Status.
                                OnStatus(_CdStatus + " - " + _MsgErro);
                            }
                    }
                }
            }
            catch (Exception)
            {
                oRtn = false;
                throw;
            }
            
            return oRtn;
        }

        /// <summary>
        /// Checks whether the finger on the reader is stored under a different template than lid.
        /// Returns true when there is a conflict: either another user's code, which puts the
        /// matched id in lOutraPessoa, or the same user's code at another finger position. Returns
        /// false when the match is lid itself, when the capture fails, or when no templates are
        /// cached.
        /// </summary>
        public Boolean IdentificarId(Int64 lid, ref Int64 lOutraPessoa)
        {
            List<IdentifyRet>   oLstIde = new List<IdentifyRet>();
            IdentifyRet         oIde;
            Boolean             oRtn = false;
            
            // -1 means no other person was matched.
            lOutraPessoa = -1;
            
            try
            {
                // Does not start the reader or reload templates. It relies on _oIde from an
                // earlier Inicializar or CarregarBase.
                if (_oIde == null)
                {
                    _CdStatus = "-50";
                    _MsgErro = "Nenhuma Digital Cadastrada";
                }
                else
                {
                    OnStatus("Posicione o Dedo no Leitor !");
                    String  sTemp   = lid.ToString();
                    String  sTemp2;
                    // Splits lid into finger digit and user code. For example, 1232 gives sPosD
                    // "2" and sTemp "123".
                    String  sPosD   = sTemp.Substring(sTemp.Length-1, 1);
                    sTemp  = sTemp.Substring(0,sTemp.Length-1);
                    
                    oIde  = new IdentifyRet();
                    oRtn = RetornaIDDigital(ref oIde);

                    if (oRtn) 
                    {
                        sTemp2  = oIde.id.ToString();
                        String  sPosD2  = sTemp2.Substring(sTemp2.Length-1, 1);
                        sTemp2  = sTemp2.Substring(0, sTemp2.Length-1);
                        
                        _CdStatus = "";
                        // A match of 4561 against lid 1232 compares "456" with "123", so the
                        // finger belongs to user 456 and lOutraPessoa becomes 4561.
                        if (sTemp != sTemp2)
                        {
                            lOutraPessoa = oIde.id;
                            _MsgErro = "Digital Cadastrada Para Outra Pessoa (" + sTemp2 + ")";
                            oRtn    = true; 
                        }
                        else
                            {
                                // A match of 1235 against lid 1232 has the same user code, but
                                // finger "5" differs from "2".
                                if (sPosD != sPosD2) 
                                {
                                    _MsgErro = "Digital Cadastrada Para a Posicao [" + sPosD2 + "]";
                                    oRtn    = true;
                                }
                                else
                                {
                                    _MsgErro = "";
                                }
                            }
                    }
                }
            }
            catch (Exception)
            {
                oRtn = false;
                throw;
            }
            
            return oRtn;
        }

        /// <summary>
        /// Enrolls a new template under lid, asking the operator to retry after each failure until
        /// it succeeds or they answer No. On success the entry is appended to oListIde (created if
        /// null) and _oIde is reloaded. Returns the result of the last attempt.
        /// </summary>
        public Boolean IncluirId(Int64 lid, ref List<IdentifyRet> oListIde)
        {
            Boolean     bRet        = false; 
            RetCode     rcRet       = (RetCode)(-2);
            Boolean     bFim        = false;
            
            try
            {
                String  sTemp   = "";
                String  sTemp2  = "";
                while (!bFim)
                {
                    bRet = false;
                    // At least two digits are needed: one or more for the user code plus the
                    // finger digit.
                    if (lid >= 10)  
                    {
                        sTemp   = lid.ToString();
                        sTemp2  = sTemp.Substring(0,sTemp.Length - 1);
                        // Shown to the operator as user and finger, for example 1234 becomes
                        // "123-4".
                        sTemp   = sTemp.Substring(0, sTemp.Length-1) + "-" + sTemp.Substring(sTemp.Length - 1, 1);

                        OnStatus("Pressione o Dedo no Digitalizador 3 (Vezes) !\nId: " + sTemp);
                        // The reader needs three presses of the finger for one enrollment, as the
                        // status message tells the operator.
                        rcRet   = _idbio.CaptureAndEnroll(lid);
                        bRet    = TratarRetorno(rcRet);

                        if (bRet || (int)rcRet == -9) 
                        {
                            if (bRet)
                            {
                                bFim = true;
                                if (oListIde == null)
                                    oListIde = new List<IdentifyRet>();
                               
                                oListIde.Add(new IdentifyRet(){ id=lid, ret=rcRet, quality=0, score=0, sdCDuser=sTemp2});
                                // Reloads the cache so later lookups see the new template. Its
                                // return value is not checked.
                                CarregarBase(_FileBD, ref _oIde);
                            }
                            else
                            {
                                if ((int)rcRet == -9) 
                                    _MsgErro = "Digital Já Cadastrada !\nId: " + sTemp;
                            }
                        }
                        else
                        {
                            if ((int)rcRet == -6) 
                                _MsgErro = "Tempo Esgotado !";
                        }

                        // The retry prompt shows the code and message left by TratarRetorno, or
                        // the custom ones set just above.
                        if (!bFim)
                        {
                            DialogResult sResp;
                            sResp = MessageBox.Show(
                                                    _Tela,
                                                    "(" + _CdStatus + ") " + _MsgErro + "\nTenta Novamente ?",
                                                    "Atenção",
                                                    MessageBoxButtons.YesNo,
                                                    MessageBoxIcon.Question);

                            if (sResp == DialogResult.No)
                            {
                                bFim = true;
                                // On cancel CdStatus holds the id instead of a device code, and
                                // bRet stays false.
                                _CdStatus   = lid.ToString();
                                _MsgErro    = "Cancelado Pelo Operador !";
                            }
                            else
                            {
                                _CdStatus = "";
                                _MsgErro  = "";
                            }
                        }
                    }
                    else
                    {
                        bFim        = true;
                        _CdStatus   = lid.ToString();
                        _MsgErro    = "ID deve ser Maior ou Igual a 10";
                    }
                }

            }
            catch (System.Exception ex)
            {
                _CdStatus = "999999";
                _MsgErro = "clsControliD.IncluirId: \n" + ex.Message;
            }
            finally
            {
                // Clears the status text shown to the operator, whatever the outcome.
                OnStatus("");
            }

            return bRet;
        }

        /// <summary>
        /// Checks Usuario, not the sDados parameter. It must parse as a base-10 Int32 greater than
        /// zero.
        /// </summary>
        private Boolean ValidarID(String sDados)
        {
            Boolean bRet = false; 

            try
            {
                // A non-numeric or overflowing value makes Convert throw, and a null string
                // converts to 0. Every failing case ends in the catch below.
                if (Convert.ToInt32(_Usuario,10) <= 0)
                    throw new System.Exception();

                bRet = true;
            }
            catch
            {
                _CdStatus = "999999";
                _MsgErro = "Usuário tem que ser um Numero e Maior do que ZERO";
            }
            

            return bRet;
        }

        /// <summary>
        /// Turns a device return code into success or failure. It stores the code in CdStatus and a
        /// message in MsgErro, and only 0 and 1 count as success. Codes -18, -10 and -2 get fixed
        /// messages, and any other failure takes the library's own text.
        /// </summary>
        private Boolean TratarRetorno(RetCode rcRet)
        {
            Boolean bRet = false;

            // Runs before the switch, so CdStatus reflects every call made through here,
            // successful or not.
            this._CdStatus = ((int)rcRet).ToString() ;
            _MsgErro = "";

            try
            {
                switch ((int)rcRet)
                {
                    case -21:
                        break;
                    case -20:
                        break;
                    case -19:
                        break;
                    case -18:
                        _MsgErro = "Digital Nao Cadastrada !";
                        break;
                    case -17:
                        break;
                    case -16:
                        break;
                    case -15:
                        break;
                    case -14:
                        break;
                    case -13:
                        break;
                    case -12:
                        break;
                    case -11:
                        break;
                    case -10:
                        _MsgErro = "Erro ao Ler Digital !";
                        break;
                    case -9:
                        break;
                    case -8:
                        break;
                    case -7:
                        break;
                    case -6:
                        break;
                    case -5:
                        break;
                    case -4:
                        break;
                    case -3:
                        break;
                    case -2:
                        _MsgErro = "Nenhum Leitor Digital Encontrado !";
                        break;
                    case -1:
                        break;
                    case 0:
                        bRet = true;
                        break;
                    case 1:
                        bRet = true;
                        break;
                    case 2:
                        break;
                    case 3:
                        break;
                    default:
                        break;
                }

                
                // Failures without a custom message get the library's own text, so MsgErro is not
                // empty after a failure.
                if (!bRet && string.IsNullOrEmpty(_MsgErro))
                    _MsgErro = CIDBio.GetErrorMessage(rcRet);
            }
            catch (System.Exception ex)
            {
                _CdStatus = "999999";
                _MsgErro = "clsControliD.TratarRetorno: \n" + ex.Message;
                bRet = false; 
                // Rethrows after filling the fields, so the exception reaches the calling method's
                // catch.
                throw;
            }

            return bRet;
        }

        /// <summary>
        /// Finds the first free template id for a user code by appending a finger digit 0 to 9 and
        /// skipping ids already in _oIde. For example, with 1230 and 1231 taken, "123" gives 1232.
        /// Returns -990 when all ten are taken.
        /// </summary>
        private long ProximoId(String sId)
        {
            long    lResult = -1;

            try
            {
                sId = sId.Trim();
                if (_oIde == null)
                    lResult = Int64.Parse(sId + "0");
                else
                {
                    for (int i=0; i<10; i++) 
                    {
                        lResult = Int64.Parse(sId + i);
                        if (!_oIde.Exists(x => x.id == lResult)) break;
                        // Only kept if the loop finishes without finding a free digit.
                        lResult = -990;
                    }
                }
            }
            catch (Exception ex)
            {
                lResult = -990;
                // A non-numeric or overflowing code makes Int64.Parse throw, and the error is
                // rethrown with the method name prepended.
                throw new  Exception("ProximoId: \n" + ex.Message);
            }
            
            return lResult;
        }

        private UInt32 RemoverInDB(Int32 iPos, ref Int64[] aArr)
        {
            return 0;
        }

        // Salvar o banco de dados
        private Boolean SalvarBase(String sFile, ref List<IdentifyRet> oIde)
        {
            // An empty or null file path skips all file work and still returns true.
            Boolean bRet = true;
            
            if (!string.IsNullOrEmpty(sFile))
            {
                // An empty list means the reader holds no templates, so the ".fid" file is removed
                // rather than written empty.
                if (oIde == null || oIde.Count() <= 0)
                {
                    try
                    {
                        File.Delete(Path.ChangeExtension(sFile, "fid"));
                    }
                    catch (System.Exception)
                    {
                        bRet = false;
                    }

                }
                else
                {
                    bRet = SalvarBDTXT(sFile, oIde);


                }
            }
            
            return bRet;
        }

        /// <summary>
        /// Rewrites the ".fid" file with one template id per line.
        /// </summary>
        private Boolean SalvarBDTXT(String sFile, List<IdentifyRet> oIde)
        {
            Boolean bRet = false;
            try
            {
                // Whatever extension sFile has, the data goes to a ".fid" file with the same base
                // name.
                sFile = Path.ChangeExtension(sFile, "fid");

                try
                {
                    File.Delete(sFile);
                }
                catch (Exception)
                {
                    bRet = false;
                }


                // After the delete above, OpenOrCreate normally creates a fresh file.
                FileStream oFile = new FileStream(sFile, FileMode.OpenOrCreate, FileAccess.Write);
                StreamWriter oStream = new StreamWriter(oFile);
           
                foreach (IdentifyRet oid in oIde)
                {
                    // Zero and negative ids are not written.
                    if (oid.id > 0)
                        oStream.WriteLine(oid.id);
                }
            
                oStream.Close();
                oFile.Close();
                bRet = true;
            
            }
            catch (System.Exception)
            {
                throw;
            }

            return bRet;
        }

        /// <summary>
        /// Starts the library and loads the template list into _oIde. Most public operations call
        /// this before touching the reader, and it returns false if either step fails.
        /// </summary>
        private Boolean Inicializar()
        {
            Boolean     bRet = false;
            RetCode     rcRet = (RetCode)(-2);
     
            try
            {
                OnStatus("Iniciando Leitor Digial !");
                rcRet = CIDBio.Init();
                bRet = TratarRetorno(rcRet);

                if (!bRet)
                    bRet = ((int)rcRet == 1);

                if (bRet)
                    bRet = CarregarBase(_FileBD, ref _oIde);

            }
            catch (System.Exception ex)
            {
                _CdStatus = "999999";
                _MsgErro = "clsControliD.Inicializar: \n" + ex.Message;
            }


            return bRet;
        }

        // Caregar a Lista / array com os ids já cadastrados
        private Boolean CarregarBase(String sFile, ref List<IdentifyRet> oIde)
        {
            // Rebuilds oIde from the ids the reader reports, splitting each id into user code and
            // finger digit. oIde is set to null first and is only created when at least one id
            // exists, so an empty reader yields null.
            Boolean bRet = false;
            RetCode rcRet = (RetCode)(-2);

            try
            {
                Int64[] aArr = null;
                oIde    = null;
                OnStatus("Verificando IDs !");
                rcRet = _idbio.GetTemplateIDs(out aArr);
                // Code 2 is treated as a successful listing here, even though TratarRetorno alone
                // reports it as a failure.
                bRet = TratarRetorno(rcRet) || ((int)rcRet == 2);

                if (bRet && File.Exists(sFile)) 
                    File.ReadAllLines(sFile).ToList<string>();

                if (bRet)
                {
                    String  sTemp1;
                    long    lTemp;
                    
                    foreach (Int64 item in aArr) 
                    {
                        sTemp1  = item.ToString();
                        // Last digit, for example 1234 gives posdedo 4.
                        sTemp1  = sTemp1.Substring(sTemp1.Length - 1, 1).Trim(); 
                        if(!string.IsNullOrEmpty(sTemp1)) 
                            Int64.TryParse(sTemp1, out lTemp);
                        else
                            lTemp = -1;

                        sTemp1  = item.ToString();
                        // Remaining digits, for example 1234 gives sdCDuser "123". A single-digit
                        // id gives an empty user code.
                        sTemp1  = sTemp1.Substring(0, sTemp1.Length-1).Trim();
                        if (oIde == null)
                            oIde = new List<IdentifyRet>();
                        oIde.Add(new IdentifyRet(){   id        =   item, 
                                                      sdCDuser  =   sTemp1.Trim(), 
                                                      posdedo   =   lTemp, 
                                                      quality   =   0, 
                                                      score     =   0,
                                                      ret       =   (RetCode)0
                                                    });
                    }
                }
            }
            catch (System.Exception ex)
            {
                bRet = false;
                _CdStatus = "999999";
                _MsgErro = "clsControliD.CarregarBase: \n" + ex.Message;
            }
            

            return bRet;
        }

        // Manutenção dos IDs -> Inclui e exclui os IDs da base
        private bool Manutencao(List<IdentifyRet> oIde, String sIdUser)
        {
            // Shows FormDigitais modally with the user's templates and a reference to this
            // instance, so the form can call back into this class. Returns true once the dialog
            // closes without an exception and clears the status fields.
            bool bRet = false;
            FormDigitais    oFrm = null;
            try
            {
                oFrm = new FormDigitais();
                oFrm._oIde     = oIde;
                oFrm._sIdUser  = sIdUser;
                oFrm._oClass   = this;
           
                // Blocks until the operator closes the dialog.
                oFrm.ShowDialog(_Tela);

                bRet=true;
                _MsgErro = "";
                _CdStatus = "";
            }
            catch (System.Exception ex)
            {
                _CdStatus = "999999";
                _MsgErro = "clsControliD.Manutencao: \n" + ex.Message;
            }
            finally
            {
                // The form is disposed even when ShowDialog throws.
                if (oFrm != null)
                {
                    oFrm.Dispose();
                    oFrm.Refresh();
                    oFrm = null;
                }
            }
            return bRet;
        }
        #endregion
    }
}
