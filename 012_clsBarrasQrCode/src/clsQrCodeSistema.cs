/*
 * Maps each module of the system to the data a QR code should carry and where that image goes on a
 * screen. The constructor builds the whole table again for every instance, and QrCodePadrao
 * creates a fresh instance on each call before it searches the table by Codigo. Each of the eleven
 * distinct enum values has exactly one entry, so every member, the aliases included, finds a
 * match.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Security.Cryptography;

namespace clsBarrasQrCode
{
    public class clsQrCodeSistema
    {
        public enum enumModulos
        {
            /// <summary>
            /// The numbers are explicit because lookups compare Codigo with ==; an alias and its
            /// target are the same value and are indistinguishable at run time.
            /// </summary>
            BasedeConhecimentos = 0,
            Cadastro = 1,
            CheckOut = 2,
            Compras = 3,
            Estoque = 4,
            Financeiro = 5,
            Gerencia = 6,
            FenreLix = 7,
            EvteVik = 8,
            Operacao = 9,
            Precos = 10,
            // The screens ask under these names for the entries above: the point of sale
            // (FormCaixa) for FenreLix, the product screen for Precos, the maintenance menu for
            // the knowledge base.
            Caixa = FenreLix,
            Produto = Precos,
            Manutencao = BasedeConhecimentos
        }
        /// <summary>
        /// Stays null until the constructor fills it. The list is public, so callers can add or
        /// change entries on their own instance.
        /// </summary>
        public List<QrCodes> lstURL = null;


        public clsQrCodeSistema()
        {
            lstURL = new List<QrCodes>();
            // The order of entries does not affect lookups today. FindIndex takes the first match,
            // though, so a later entry with a repeated Codigo would never be returned. Every entry
            // uses height 101 and width 104; only the Location differs, for example (12, 246) for
            // CheckOut and Financeiro against (170, 435) for most others.
            lstURL.Add(new QrCodes(enumModulos.BasedeConhecimentos, "https://suporte.example", 101, new Point(170, 435), 104));
            lstURL.Add(new QrCodes(enumModulos.EvteVik, "http://www.empresa.example/", 101, new Point(210, 445), 104));
            lstURL.Add(new QrCodes(enumModulos.FenreLix, "http://www.empresa.example/", 101, new Point(260, 410), 104));
            lstURL.Add(new QrCodes(enumModulos.Cadastro, "https://suporte.example/kb/cadastro", 101, new Point(170, 435), 104));
            lstURL.Add(new QrCodes(enumModulos.CheckOut, "https://suporte.example/kb/check-out", 101, new Point(12, 246), 104));
            lstURL.Add(new QrCodes(enumModulos.Compras, "https://suporte.example/kb/compras", 101, new Point(170, 435), 104));
            lstURL.Add(new QrCodes(enumModulos.Estoque, "https://suporte.example/kb/estoque", 101, new Point(170, 435), 104));
            lstURL.Add(new QrCodes(enumModulos.Financeiro, "https://suporte.example/kb/financeiro", 101, new Point(12, 246), 104));
            lstURL.Add(new QrCodes(enumModulos.Gerencia, "https://suporte.example/kb/gerencia", 101, new Point(170, 435), 104));
            lstURL.Add(new QrCodes(enumModulos.Operacao, "https://suporte.example/kb/operacao", 101, new Point(170, 435), 104));
            lstURL.Add(new QrCodes(enumModulos.Precos, "https://suporte.example/kb/produto", 101, new Point(170, 435), 104));
        }
    }
}
