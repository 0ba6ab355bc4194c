using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using clsControliD;
using Digitalizador;
using Xunit;

namespace Tests.P026
{
    // The readers' files beside the program are shared: these classes run one after the other.
    [Collection("Leitores")]
    public class iDBioTests
    {
        // Job: enrolment. The user must be a positive number before the reader is tried.
        [Fact]
        public void Cadastrar_RefusesInvalidUser()
        {
            var bio = new iDBio { Usuario = "0" };
            Assert.False(bio.Cadastrar());
            Assert.Equal("999999", bio.CdStatus);
            Assert.Equal("Usuário tem que ser um Numero e Maior do que ZERO", bio.MsgErro);
        }

        // Job: deleting every fingerprint (Ctrl+Del on the maintenance screen). The reader is emptied
        // and the id file (the base's name with the fid extension) is deleted, not left empty.
        [Fact]
        public void Excluir_EmptiesReader_AndDeletesIdFile()
        {
            string file = Path.GetTempFileName();
            string fid = Path.ChangeExtension(file, "fid");
            File.WriteAllText(fid, "421\n");
            var bio = new iDBio { FileDB = file };
            Assert.True(bio.Excluir('N'));
            Assert.False(File.Exists(fid));
            File.Delete(file);
        }

        [Fact]
        public void IncluirId_BelowTen_IsRefused()
        {
            var bio = new iDBio();
            List<iDBio.IdentifyRet> ids = null;
            Assert.False(bio.IncluirId(7, ref ids));
            Assert.Equal("7", bio.CdStatus);
            Assert.Equal("ID deve ser Maior ou Igual a 10", bio.MsgErro);
            Assert.Null(ids);
        }

        // Job: the maintenance screen lists ten fingers and marks the enrolled ones.
        [Fact]
        public void FormDigitais_MarksEnrolledFingers()
        {
            var bio = new iDBio();
            using (var frm = new FormDigitais())
            {
                frm._oClass = bio;
                frm._sIdUser = "42";
                frm._oIde = new List<iDBio.IdentifyRet> { new iDBio.IdentifyRet { id = 423, sdCDuser = "42", posdedo = 3 } };
                frm.Show();

                var lista = (ListBox)frm.Controls["listBoxDedos"];
                Assert.Equal(10, lista.Items.Count);
                var dedo3 = (GListBoxItem)lista.Items[3];
                Assert.Equal(1, dedo3.ImageIndex);
                Assert.Equal(" 3", dedo3.Text);
                var dedo0 = (GListBoxItem)lista.Items[0];
                Assert.Equal(0, dedo0.ImageIndex);
                Assert.Equal(" 0 - Não Registrado", dedo0.Text);
            }
        }
    }
}
