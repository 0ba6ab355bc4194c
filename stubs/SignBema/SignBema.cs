// Stand-in for sign_bema.dll, the fiscal printer maker's Windows DLL that signs PAF-ECF files
// with the EAD record; a Windows DLL can't be loaded here. It holds only what 068 clsEAD calls.
// The EAD is the file's MD5 raised to the private exponent modulo the key's modulus (RSA, done
// with .NET's MD5 and BigInteger), written as hexadecimal as long as the modulus. The keys are
// hexadecimal: the public one the modulus, the private one the private exponent; the public
// exponent is 65537.
using System;
using System.Globalization;
using System.IO;
using System.Numerics;
using System.Security.Cryptography;
using System.Text;

namespace SignBema
{
    public class Assinatura
    {
        /// <summary>
        /// Signs cNomeArquivo and hands the signature back in cRegistroEAD; with iGrava 1 it also
        /// appends the line "EAD" + signature to the file. Answers 1, or 0 with an empty
        /// cRegistroEAD when the file or a key can't be read.
        /// </summary>
        public static int generateEAD(string cNomeArquivo, string cChavePublica, string cChavePrivada, ref string cRegistroEAD, int iGrava)
        {
            BigInteger n, d;
            if (!File.Exists(cNomeArquivo) || !Hexa(cChavePublica, out n) || !Hexa(cChavePrivada, out d) || n.IsZero)
            {
                cRegistroEAD = "";
                return 0;
            }
            byte[] md5;
            using (var oMd5 = MD5.Create())
                md5 = oMd5.ComputeHash(File.ReadAllBytes(cNomeArquivo));
            var m = new BigInteger(Reverso(md5));
            string sEad = BigInteger.ModPow(m, d, n).ToString("X").TrimStart('0').PadLeft(cChavePublica.Trim().Length, '0');
            if (iGrava == 1)
                File.AppendAllText(cNomeArquivo, "EAD" + sEad + "\r\n", Encoding.ASCII);
            cRegistroEAD = sEad;
            return 1;
        }

        private static bool Hexa(string sChave, out BigInteger valor)
        {
            // A leading 0 keeps the number positive.
            return BigInteger.TryParse("0" + (sChave ?? "").Trim(), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, out valor) && (sChave ?? "").Trim() != "";
        }

        // BigInteger reads little-endian; a trailing 0 keeps the value unsigned.
        private static byte[] Reverso(byte[] b)
        {
            var r = new byte[b.Length + 1];
            for (int i = 0; i < b.Length; i++) r[i] = b[b.Length - 1 - i];
            return r;
        }
    }
}
