/*
 * Keeps a fingerprint store on disk and enrolls, deletes and identifies fingers against it through
 * the NBioAPI search engine. The store is two files named from FileDB: a .FDB file that the search
 * engine saves and loads, and a .FID text file with one tab-separated line (id, FingerID,
 * SampleNumber) per stored sample. Each public method starts the engine, loads both files into the
 * engine and an in-memory array of records, changes the engine and the array, then rewrites both
 * files. The caller sets Dados (and FileDB) first, reads the outcome from the bool result, reads
 * Dados for an identified ID, and reads MsgErro on failure.
 */
using System;
using NITGEN.SDK.NBioBSP;
using System.IO;

namespace ZENDABEX
{
    public class clsNETGIN
    {
        #region variável globais
            /// <summary>
            /// Search engine built on this API instance; it holds whatever .FDB content
            /// CarregarBase last loaded, and every method shares it.
            /// </summary>
            private NBioAPI                     m_NBioAPI;
            private NBioAPI.NSearch             m_NSearch;
            /// <summary>
            /// User ID as decimal text: input for enrolling and deleting, and output of
            /// Identificar.
            /// </summary>
            private string _Dados;
            private string _FileBD;
            /// <summary>
            /// Error text in the form "code|description", e.g. "-1|..." from ValidarID or "&lt;SDK
            /// code&gt;|&lt;SDK description&gt;" from RetErrorMsg; it is not cleared on success.
            /// </summary>
            private string _MsgErro;
            private string _Modelo;
        #endregion

        #region Argumentos
        public string Dados
        {
            set {_Dados = value; }
            get { return _Dados; }
        }
        public string FileDB
        {
            set { _FileBD = value; }
        }
        public string MsgErro{
            get { return _MsgErro; }
        }
        public string Modelo
        {
            set { _Modelo = value; }
        }
        #endregion

        #region Construtor Destrutor
            public clsNETGIN()
            {
                m_NBioAPI = new NBioAPI();
                m_NSearch = new NBioAPI.NSearch(m_NBioAPI);
            }
            /// <summary>
            /// Empties the engine's in-memory database when the object is finalized; the files on
            /// disk are not touched.
            /// </summary>
            ~clsNETGIN()
            {
                m_NSearch.ClearDB();
            }
        #endregion

        #region public metodos
        /// <summary>
        /// The ID must validate and the engine must start before the reader is opened; the device
        /// is closed whether or not enrollment succeeded. Any exception from parsing or file access
        /// reaches the caller.
        /// </summary>
        public bool Cadastrar()
            {
                bool retFunc = false;
                uint nRet;
                try
                {
                    listSearchDB[] aDB = new listSearchDB[1];
                    if (ValidarID(_Dados))
                        if (Inicializar())             //Inicialização dos Objetos
                        {
                            NBioAPI.Type.HFIR hCapFIR = null;
                            m_NBioAPI.OpenDevice(255);
                            //Realiza uma leitura na leitora e armazena em hCapFIR
                            nRet = m_NBioAPI.Enroll(out hCapFIR, null);
                            if (nRet != NBioAPI.Error.NONE)
                            {
                                _MsgErro = RetErrorMsg(nRet);
                            }
                            m_NBioAPI.CloseDevice(255);
                            if (nRet == NBioAPI.Error.NONE)
                            if (Excluir('N'))       //Exclui o FID original mantendo o DB para substituir o código.
                                if (CarregarBase(_FileBD, ref aDB))
                                {
                                    uint nID = 0;
                                    nID = Convert.ToUInt32( this._Dados, 10);
                                    if (nRet == NBioAPI.Error.NONE)
                                    {
                                        NBioAPI.NSearch.FP_INFO[] FP_DATA;
                                        // AddFIR stores the new template under nID and returns one
                                        // FP_INFO per stored finger sample.
                                        nRet = m_NSearch.AddFIR(hCapFIR, nID, out FP_DATA);
                                        if (nRet != NBioAPI.Error.NONE)
                                        {
                                            _MsgErro = RetErrorMsg(nRet);
                                        }
                                        if (nRet == NBioAPI.Error.NONE)
                                        {
                                            foreach (NBioAPI.NSearch.FP_INFO fp in FP_DATA)
                                            {
                                                // The array is created with one empty slot, so the
                                                // first record fills slot 0 and each later one grows
                                                // the array by one. For example, two loaded lines
                                                // plus three new samples give a length of 5.
                                                if (!string.IsNullOrEmpty(aDB[0].id))
                                                    Array.Resize<listSearchDB>(ref aDB, aDB.Length + 1);
                                                aDB[aDB.Length - 1].id = fp.ID.ToString();
                                                aDB[aDB.Length - 1].FingerID = fp.FingerID.ToString();
                                                aDB[aDB.Length - 1].SampleNumber = fp.SampleNumber.ToString();
                                                aDB[aDB.Length - 1].Status = "A";
                                            }
                                            // Writes the engine to .FDB and the array's "A" rows
                                            // to .FID; this result is the method's result.
                                            retFunc = SalvarBase(_FileBD, ref aDB);
                                        }
                                    }
                                }
                        }
                }
                catch (Exception)
                {
                    throw;
                }
                return retFunc;
            }
            /// <summary>
            /// Passing 'S' starts the engine first; 'N' assumes a caller already did, as Cadastrar
            /// does.
            /// </summary>
            public bool Excluir(char cFuncao = 'S')
            {
                listSearchDB[] aDB = new listSearchDB[1];
                bool retFunc = false;
                try
                {
                    if (cFuncao == 'S')
                        retFunc = Inicializar();
                    else
                        retFunc = true;

                    retFunc = retFunc && CarregarBase(_FileBD, ref aDB);
                    if (retFunc)
                    {
                        retFunc = false;
                        // Removes every sample of the user from the engine. A non-numeric Dados
                        // throws here and is rethrown.
                        uint nRet = m_NSearch.RemoveUser(Convert.ToUInt32(_Dados.Trim()));
                        // Return code 777 is accepted as well as NONE, so the .FID rows are still
                        // marked and the files saved in that case.
                        if (nRet == NBioAPI.Error.NONE || nRet == 777)
                        {
                            for (int i = 0; i < aDB.Length; i++)
                            {
                                if (!string.IsNullOrEmpty(aDB[i].id) && aDB[i].id.Trim() == _Dados.Trim())
                                {
                                    // Rows marked "E" are left out when SalvarBDTXT writes the
                                    // .FID file, so the ID disappears from both files.
                                    aDB[i].Status = "E";
                                }
                            }
                            retFunc = true;
                        }
                        else
                        {
                            _MsgErro = RetErrorMsg(nRet);
                        }
                        retFunc = retFunc && SalvarBase(_FileBD, ref aDB);
                    }
                }
                catch (Exception)
                {
                    throw;
                }
                return retFunc;
            }
            /// <summary>
            /// Unlike Excluir, this removes the ID's samples one (finger, sample) pair at a time,
            /// using the pairs recorded in the .FID file.
            /// </summary>
            public bool ExcluirUma(char cFuncao = 'S')
            {
                listSearchDB[] aDB = new listSearchDB[1];
                bool retFunc = false;
                try
                {
                    if (cFuncao == 'S')
                        retFunc = Inicializar();
                    else
                        retFunc = true;

                    retFunc = retFunc && CarregarBase(_FileBD, ref aDB);
                    if (retFunc)
                    {

                        retFunc = false;
                        uint nRet = 0;
                        // Every matching row is removed. The first failing removal stops the loop,
                        // so rows already removed stay marked "E" and the rest stay "A".
                        for (int i = 0; i < aDB.Length; i++)
                        if (!string.IsNullOrEmpty(aDB[i].id) && aDB[i].id.Trim() == _Dados.Trim())
                        {
                            nRet = RemoverInDB(i, ref aDB);
                            if (nRet != NBioAPI.Error.NONE)
                            {
                                _MsgErro = RetErrorMsg(nRet);
                                break;
                            }
                            aDB[i].Status = "E";
                        }
                        // nRet keeps its initial 0 when no row matches, so the outcome then
                        // depends on how 0 compares with Error.NONE.
                        retFunc = nRet == NBioAPI.Error.NONE;
                        retFunc = retFunc && SalvarBase(_FileBD, ref aDB);
                    }
                }
                catch (Exception)
                {
                    throw;
                }
                return retFunc;
            }
            /// <summary>
            /// On success Dados is overwritten with the matched user's ID; on failure it keeps its
            /// previous value and MsgErro holds the SDK error.
            /// </summary>
            public bool Identificar()
            {
                listSearchDB[] aDB = new listSearchDB[1];
                uint nRet;
                bool retFunc = false;
                try
                {
                    if (Inicializar())             //Inicialização dos Objetos
                        if ( CarregarBase( _FileBD, ref aDB) )
                        {
                            m_NBioAPI.OpenDevice(255);
                            NBioAPI.Type.HFIR hCapFIR;
                            //Realiza uma leitura na leitora e armazena em hCapFIR
                            nRet = m_NBioAPI.Capture(out hCapFIR);
                            if (nRet != NBioAPI.Error.NONE)
                            {
                                _MsgErro = RetErrorMsg(nRet);
                            }
                            m_NBioAPI.CloseDevice(255);
                            if (nRet == NBioAPI.Error.NONE)
                            {
                                NBioAPI.NSearch.FP_INFO FP_DATA;
                                // Searches the loaded engine database with the fixed argument 5
                                // and returns the single best match in FP_DATA.
                                nRet = m_NSearch.IdentifyData(hCapFIR, 5, out FP_DATA);
                                if (nRet != NBioAPI.Error.NONE)
                                {
                                    _MsgErro = RetErrorMsg(nRet);
                                }
                                if (nRet == NBioAPI.Error.NONE)
                                {
                                    _Dados = FP_DATA.ID.ToString();
                                    retFunc = true;
                                }
                            }
                        }
                }
                catch (Exception)
                {
                    throw;
                }
                return retFunc;
            }
        #endregion

        #region private metodos
        /// <summary>
        /// Fills aArr from the .FID file only after the .FDB file has loaded, so the engine and the
        /// array reflect the same saved state. ClearDB runs first so the loaded records replace,
        /// rather than add to, what the engine held.
        /// </summary>
        private bool CarregarBase(string sFile, ref listSearchDB[] aArr)
        {
            bool retFunc = false;
            try
            {
                uint nRet = 0;
                sFile = Path.ChangeExtension(sFile, ".FDB");
                // When the .FDB file does not exist, nothing is loaded, aArr is left as passed in,
                // and the result comes from nRet's initial 0.
                if (File.Exists(sFile))
                {
                    m_NSearch.ClearDB();
                    nRet = m_NSearch.LoadDBFromFile(sFile);
                    if (nRet != NBioAPI.Error.NONE)
                    {
                        _MsgErro = RetErrorMsg(nRet);
                    }
                    else
                    {
                        sFile = Path.ChangeExtension(sFile, ".FID");
                        FileStream fStream = new FileStream(sFile, FileMode.Open, FileAccess.Read);
                        System.IO.StreamReader fileReader = new System.IO.StreamReader(fStream);
                        while (fileReader.Peek() >= 0)
                            try
                            {
                                string linha = fileReader.ReadLine();
                                // A line with fewer than three fields throws when the missing
                                // field is read, and the catch below ends reading there; slot 0
                                // may already have been filled or the array grown before the
                                // throw.
                                string[] vetldin = linha.Split('\t');
                                if (!(string.IsNullOrEmpty(aArr[0].id)))
                                    Array.Resize<listSearchDB>(ref aArr, aArr.Length + 1);
                                aArr[aArr.Length - 1].id = vetldin[0];
                                aArr[aArr.Length - 1].FingerID = vetldin[1];
                                aArr[aArr.Length - 1].SampleNumber = vetldin[2];
                                aArr[aArr.Length - 1].Status = "A";
                            }
                            catch //Exceção para não tentar ler o fim do arquivo que estaria vazio.
                            {
                                break;
                            }
                        fileReader.Close();
                        fStream.Close();
                    }
                }
                retFunc = (nRet == NBioAPI.Error.NONE);

            }
            catch
            {
                // File errors are reported through MsgErro and a false result rather than thrown.
                _MsgErro = "-2|Erro CarregarBase()";
            }
            return retFunc;
        }
        private bool Inicializar()
            {
                // Called before loading data in every public path; a failure sets MsgErro and
                // stops the caller before the reader is opened.
                uint nRet = m_NSearch.InitEngine();
                if (nRet != NBioAPI.Error.NONE)
                {
                    _MsgErro = RetErrorMsg(nRet);
                }
                else 
                {
                    NBioAPI.Type.VERSION nVersion = new NBioAPI.Type.VERSION();
                    m_NBioAPI.GetVersion(out nVersion);
                }
                return nRet == NBioAPI.Error.NONE;
            }
        /// <summary>
        /// Converts the stored text of row iPos back to the ID, finger and sample numbers that
        /// RemoveData expects; unparsable text throws.
        /// </summary>
        private uint RemoverInDB(int iPos, ref listSearchDB[] aArr)
            {
                return m_NSearch.RemoveData(Convert.ToUInt32(aArr[iPos].id),Convert.ToByte(aArr[iPos].FingerID),Convert.ToByte(aArr[iPos].SampleNumber));
            }
        private string RetErrorMsg(uint ret)
        {
            // For example, code 3 yields "3|" followed by the SDK's description of that code.
            string cMsg = ret.ToString();
            return cMsg + '|' + NBioAPI.Error.GetErrorDescription(ret);
        }
        /// <summary>
        /// An empty path returns false without writing anything. The .FID file is written only
        /// after the .FDB save succeeds, so a failed engine save leaves the old .FID in place.
        /// </summary>
        private bool SalvarBase(string sFile, ref listSearchDB[] aArr)
            {
                bool retFunc = false;
                uint nRet = 0;
                if (sFile != "")
                {
                    sFile = Path.ChangeExtension(sFile, ".FDB");
                    nRet = m_NSearch.SaveDBToFile(sFile);
                    if (nRet != NBioAPI.Error.NONE)
                    {
                        _MsgErro = RetErrorMsg(nRet);
                    }
                    else
                    {
                        retFunc = SalvarBDTXT(sFile, ref aArr);
                    }
                }
 
                return retFunc;
            }
        private bool SalvarBDTXT(string sFile, ref listSearchDB[] aArr)
            {
                bool retFunc = false;
                try
                {
                    // ChangeExtension adds the missing dot, so this names the same .FID file that
                    // CarregarBase reads.
                    sFile = Path.ChangeExtension(sFile, "FID");
                    // The old file is deleted before writing, so the new content fully replaces it
                    // even when there are fewer rows. For example, rows with status A, E, A
                    // produce two lines.
                    File.Delete(sFile);
                    FileStream fStream = new FileStream(sFile, FileMode.OpenOrCreate, FileAccess.Write);
                    StreamWriter fileWrite = new StreamWriter(fStream);
                    for (int i = 0; i < aArr.Length; i++)
                        if (!string.IsNullOrEmpty(aArr[i].id) && aArr[i].Status == "A")
                            fileWrite.WriteLine(aArr[i].id + "\t" + aArr[i].FingerID + "\t" + aArr[i].SampleNumber);
                    fileWrite.Close();
                    fStream.Close();
                    retFunc = true;
                }
                catch (Exception)
                {
                    throw;
                }
                return retFunc;
            }
        /// <summary>
        /// Checks the _Dados field, not the sDados argument: it must parse as a base-10 Int32
        /// greater than zero. Both "0" and "abc" end in the same -1 message and a false result.
        /// </summary>
        private bool ValidarID(string sDados)
        {
            bool retFunc = false;
            try
            {
                int nID = Convert.ToInt32(_Dados, 10);
                if (nID <= 0)
                    throw (new Exception());
                retFunc = true;
            }
            catch
            {
                _MsgErro = "-1|ID tem que ser um numero e maior do que ZERO";
            }
            return retFunc;
        }
        #endregion

        /// <summary>
        /// One .FID line kept as text. Status is "A" when the row is loaded or added and "E" once
        /// it is deleted, and only "A" rows are written back.
        /// </summary>
        private struct listSearchDB {
            public string id, FingerID, SampleNumber, Status;
        }
    } 
}
