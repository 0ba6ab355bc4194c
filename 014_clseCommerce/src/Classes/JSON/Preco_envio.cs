/*
 * Shapes an outgoing price body: list, cost and markup values plus fixed prices, each tied to a
 * trade policy id, a minimum quantity and a from–to date range.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    public class Preco_envio
    {
        public class Rootobject
        {
            public float listPrice { get; set; }
            public float costPrice { get; set; }
            public float markup { get; set; }
            public Fixedprice[] fixedPrices { get; set; }
        }

        public class Fixedprice
        {
            public string tradePolicyId { get; set; }
            public float value { get; set; }
            /// <summary>
            /// Typed object, unlike the float listPrice on Rootobject, so any JSON value or null
            /// passes through.
            /// </summary>
            public object listPrice { get; set; }
            public int minQuantity { get; set; }
            public Daterange dateRange { get; set; }
        }

        public class Daterange
        {
            /// <summary>
            /// Non-nullable, so an absent date reads as DateTime.MinValue.
            /// </summary>
            public DateTime from { get; set; }
            public DateTime to { get; set; }
        }
    }
}
