using System.IO;
using System.Text.RegularExpressions;
using Xunit;
using ZENDABEX;

namespace Tests.P064
{
    // The readers' files beside the program are shared: these classes run one after the other.
    [Collection("Leitores")]
    public class clsNETGINTests
    {
        // Job: identifying a finger. With no finger on the reader it fails with the SDK's "code|text".
        [Fact]
        public void Identificar_WithoutFinger_FailsWithCodeAndText()
        {
            var dig = new clsNETGIN { FileDB = Path.Combine(Path.GetTempPath(), "digitais.fdb"), Dados = "42" };
            Assert.False(dig.Identificar());
            Assert.Matches(new Regex(@"^[1-9][0-9]*\|.+"), dig.MsgErro);
            Assert.Equal("42", dig.Dados);
        }

        // Job: enrolling a user again. With no finger on the reader the enrolment fails with the SDK's
        // "code|text", and the user's fingerprints already on file stay.
        [Fact]
        public void Cadastrar_WithoutFinger_KeepsEnrolledFingers()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string file = Path.Combine(dir, "digitais.fdb");
            File.WriteAllText(Path.ChangeExtension(file, ".FDB"), "42\t1\t0\tDEDO42\n");
            File.WriteAllText(Path.ChangeExtension(file, ".FID"), "42\t1\t0\n");
            var dig = new clsNETGIN { FileDB = file, Dados = "42" };

            Assert.False(dig.Cadastrar());
            Assert.Matches(new Regex(@"^[1-9][0-9]*\|.+"), dig.MsgErro);
            Assert.Contains("DEDO42", File.ReadAllText(Path.ChangeExtension(file, ".FDB")));
            Assert.Contains("42\t1\t0", File.ReadAllText(Path.ChangeExtension(file, ".FID")));
            Directory.Delete(dir, true);
        }

        // Enrolment refuses an ID that is not a positive number before touching the reader or files.
        [Fact]
        public void Cadastrar_RefusesInvalidId()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            var dig = new clsNETGIN { FileDB = Path.Combine(dir, "digitais.fdb"), Dados = "0" };

            Assert.False(dig.Cadastrar());
            Assert.Equal("-1|ID tem que ser um numero e maior do que ZERO", dig.MsgErro);
            Assert.Empty(Directory.GetFiles(dir));
            Directory.Delete(dir);
        }
    }
}
