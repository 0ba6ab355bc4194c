/*
 * Indicadores is a mutable per-instance record of two strings, decimal amounts and int counts.
 * Unlike the static holders elsewhere, many can coexist. IndicadoresColecao gathers them in a
 * list.
 */
using System.Collections.Generic;

namespace CadastroCalreLia
{
    public class Indicadores
    {
        public string nome { get; set; }
        public string dados1 { get; set; }
        public decimal totRetPerc { get; set; }
        public decimal vVenda { get; set; }
        public decimal indPisCofinsMaior { get; set; }
        public decimal indPisCofinsMenor { get; set; }
        public decimal indICMSMaior { get; set; }
        public decimal indICMSMenor { get; set; }
        public decimal indNCM { get; set; }
        public decimal indNCMPerc { get; set; }
        public decimal indICMS { get; set; }
        public decimal indICMSPerc { get; set; }
        public decimal indNatRecIsent { get; set; }
        public decimal indNatRecIsentPerc { get; set; }       
        public decimal indPisCofinsSai { get; set; }
        public decimal indPisCofinsSaiPerc { get; set; }       
        public decimal indPisCofinsEnt { get; set; }
        public decimal indPisCofinsEntPerc { get; set; }  
        public decimal totProdutos { get; set; } 
        public decimal indPisCofinsMaiorPerc { get; set; }
        public decimal indPisCofinsMenorPerc { get; set; }
        public decimal indICMSMaiorPerc { get; set; }
        public decimal indICMSMenorPerc { get; set; }
        public decimal exibirVlrBase { get; set; }
        /// <summary>
        /// The counts are int while the paired percentages are decimal. Nothing in this class
        /// derives one from the other or keeps them consistent, so whoever fills an instance must
        /// set both.
        /// </summary>
        public int totEnv { get; set; }
        public int totRet { get; set; }
        public int totProdNaoRet { get; set; }
        public decimal totProdNaoRetPerc { get; set; }
    }

    /// <summary>
    /// Adds no members to List&lt;Indicadores&gt;. Add, indexing and enumeration all come from
    /// List.
    /// </summary>
    public class IndicadoresColecao : List<Indicadores>
    {
    }
}
