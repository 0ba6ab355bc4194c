/*
 * Holds two dates and three filter strings as settable properties, filled either one at a time
 * after the empty constructor or all at once through the five-argument constructor.
 */
using System;
using Auxiliares;

namespace clseCommerce.Classes
{
    public class clsServicosFiltro
    {
        public DateTime De { get; set; }
        public DateTime Ate { get; set; }

        public string FiltroPLPs { get; set; }
        public string FiltroTracks { get; set; }
        public string FiltroTracksStatus { get; set; }

        public clsServicosFiltro()
        {
        }

        /// <summary>
        /// Stores each argument in its property as given, with no checks, so null strings or an Ate
        /// earlier than De are kept unchanged.
        /// </summary>
        public clsServicosFiltro(DateTime pDe, DateTime pAte, string pFiltroPLPs, string pFiltroTracks, string pFiltroTracksStatus)
        {
            De = pDe;
            Ate = pAte;
            FiltroPLPs = pFiltroPLPs;
            FiltroTracks = pFiltroTracks;
            FiltroTracksStatus = pFiltroTracksStatus;
        }
    }
}
