/*
 * Models a paged JSON listing of carrier settings: Rootobject holds the Item array and a Paging
 * block, and each Item nests the groups of settings declared below it. All values are stored as
 * received, and nothing here checks or derives them.
 */
namespace clseCommerce.Classes.JSON
{
    public class Transportadora_Retorno
    {
        public class Rootobject
        {
            public Item[] items { get; set; }
            public Paging paging { get; set; }
        }

        public class Paging
        {
            public int page { get; set; }
            public int perPage { get; set; }
            public int total { get; set; }
            /// <summary>
            /// Stored as given; nothing here computes pages from total and perPage.
            /// </summary>
            public int pages { get; set; }
        }

        public class Item
        {
            public string id { get; set; }
            public string name { get; set; }
            public string shippingMethod { get; set; }
            public Weekendandholidays weekendAndHolidays { get; set; }
            public Maxdimension maxDimension { get; set; }
            /// <summary>
            /// Fields typed object or object[] keep whatever untyped value the deserializer
            /// produces, since no element type is fixed here.
            /// </summary>
            public object numberOfItemsPerShipment { get; set; }
            public float minimumValueAceptable { get; set; }
            public float maximumValueAceptable { get; set; }
            /// <summary>
            /// Kept as a string, so any time format in it stays unparsed.
            /// </summary>
            public string additionalTime { get; set; }
            public Additionalprice additionalPrice { get; set; }
            public Deliveryschedulesettings deliveryScheduleSettings { get; set; }
            public object[] carrierSchedule { get; set; }
            public Cubicweightsettings cubicWeightSettings { get; set; }
            public Modalsettings modalSettings { get; set; }
            public Businesshoursettings businessHourSettings { get; set; }
            public Pickuppointssettings pickupPointsSettings { get; set; }
            public Processingstatus processingStatus { get; set; }
            public string deliveryChannel { get; set; }
            public int calculationType { get; set; }
            /// <summary>
            /// A non-nullable bool, so an absent value reads as false.
            /// </summary>
            public bool isActive { get; set; }
        }

        public class Weekendandholidays
        {
            /// <summary>
            /// Non-nullable bools, so missing flags read as false.
            /// </summary>
            public bool saturday { get; set; }
            public bool sunday { get; set; }
            public bool holiday { get; set; }
        }

        public class Maxdimension
        {
            public float largestMeasure { get; set; }
            public float maxMeasureSum { get; set; }
        }

        public class Additionalprice
        {
            public int method { get; set; }
            public float value { get; set; }
        }

        public class Deliveryschedulesettings
        {
            public bool useDeliverySchedule { get; set; }
            public object[] dayOfWeekForDelivery { get; set; }
            public int maxRangeDelivery { get; set; }
            public object[] dayOfWeekBlockeds { get; set; }
        }

        public class Cubicweightsettings
        {
            public float volumetricFactor { get; set; }
            public float minimunAcceptableVolumetricWeight { get; set; }
        }

        public class Modalsettings
        {
            public object[] modals { get; set; }
            public bool useOnlyItemsWithDefinedModal { get; set; }
        }

        public class Businesshoursettings
        {
            /// <summary>
            /// Array of per-day hours; each entry pairs an integer dayOfWeek with opening and
            /// closing times kept as strings.
            /// </summary>
            public Carrierbusinesshour[] carrierBusinessHours { get; set; }
            public bool isOpenOutsideBusinessHours { get; set; }
        }

        public class Carrierbusinesshour
        {
            public int dayOfWeek { get; set; }
            public string openingTime { get; set; }
            public string closingTime { get; set; }
        }

        public class Pickuppointssettings
        {
            /// <summary>
            /// Pickup point ids are strings, while tags and sellers stay untyped.
            /// </summary>
            public string[] pickupPointIds { get; set; }
            public object[] pickupPointTags { get; set; }
            public object[] sellers { get; set; }
        }

        public class Processingstatus
        {
            public int status { get; set; }
            /// <summary>
            /// Untyped, so an error message of any JSON shape, or null, can be held.
            /// </summary>
            public object errorMessage { get; set; }
        }
    }
}
