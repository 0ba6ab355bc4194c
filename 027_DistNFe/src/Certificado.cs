/*
 * Obtains an X509 certificate, either by letting the user pick one in a Windows dialog from the
 * current user's personal store, or by building it from Base64 certificate bytes and a password.
 */
using System;
using System.Security.Cryptography.Xml;
using System.Security.Cryptography.X509Certificates;

namespace DistNFe
{
    public class Certificado
    {
        public static X509Certificate2 SelecionarCertificado()
        {

            // "MY" is the current user's personal store; OpenExistingOnly makes Open fail instead
            // of creating the store when it does not exist.
            System.Security.Cryptography.X509Certificates.X509Store store = new System.Security.Cryptography.X509Certificates.X509Store("MY", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser);
            store.Open(System.Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly);
            System.Security.Cryptography.X509Certificates.X509Certificate2Collection collection = System.Security.Cryptography.X509Certificates.X509Certificate2UI.SelectFromCollection(store.Certificates, "Certificados disponíveis", "Selecione o certificado digital", System.Security.Cryptography.X509Certificates.X509SelectionFlag.SingleSelection);
            store.Close();
            // Cancelling the dialog gives an empty collection, so null is returned;
            // SingleSelection limits the result to one certificate.
            if (collection.Count == 0)
                return null;
            else
                return collection[0];

        }

        public static X509Certificate2 SelecionarCertificadoArquivo(string certificadoBase64, string senha)
        {
            // Text that is not valid Base64 throws FormatException here, before the password is
            // ever checked.
            byte[] byteCertificado = Convert.FromBase64String(certificadoBase64);
            System.Security.Cryptography.X509Certificates.X509Certificate2 cert1 = new System.Security.Cryptography.X509Certificates.X509Certificate2(byteCertificado, senha);

            return cert1;

        }

    }
}
