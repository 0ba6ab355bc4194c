using System;
using System.Diagnostics;
using System.IO;
using Tests.P021Banco;

namespace Tests.P013
{
    /// <summary>The SIGEP stand-in (stubs/Correios) on a free loopback port, with a data folder of its own.</summary>
    sealed class Sigep : IDisposable
    {
        readonly Process _processo;
        public readonly string Pasta = Path.Combine(Path.GetTempPath(), "sigep_" + Guid.NewGuid().ToString("N"));
        public readonly string Url;

        public Sigep()
        {
            int iPorta = StandIn.PortaLivre();
            Url = "http://127.0.0.1:" + iPorta + "/SigepMasterJPA/AtendeClienteService/AtendeCliente";
            _processo = StandIn.Iniciar("Correios", iPorta + " \"" + Pasta + "\"");
        }

        /// <summary>The labels it issued, one "label, service id, date" a line.</summary>
        public string[] Etiquetas => File.Exists(Path.Combine(Pasta, "etiquetas.txt")) ? File.ReadAllLines(Path.Combine(Pasta, "etiquetas.txt")) : new string[0];

        public void Dispose()
        {
            try
            {
                _processo.Kill();
                _processo.WaitForExit(5000);
            }
            catch (InvalidOperationException)
            {
            }
            try
            {
                Directory.Delete(Pasta, true);
            }
            catch (IOException)
            {
            }
        }
    }
}
