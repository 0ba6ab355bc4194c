/*
 * Declares the types exchanged with the urn:Magento SOAP service and a WCF client for it. A caller
 * fills a catalogProductCreateEntity, with its nested attribute and stock entities, and passes it
 * to create or update. XmlSerializer writes the fields as elements in the order their Order values
 * give. PortTypeClient implements PortType by forwarding each call unchanged to the channel that
 * ClientBase builds from the binding and address it was given.
 */
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Xml.Serialization;

/// <summary>
/// The client of the shop's SOAP catalog service (clsMagento): login gives the session that the other
/// calls carry, endSession closes it; a product is created with its type, attribute set, SKU and data,
/// or updated by its SKU or id (identifierType). A refusal comes back as a fault with a code.
/// </summary>
namespace clseCommerce.srvMagento
{
    [XmlType(Namespace = "urn:Magento")]
    public class associativeEntity
    {
        /// <summary>
        /// Order puts key before value in the element sequence. XmlSerializer requires that once
        /// any member of a type sets Order, every member sets it.
        /// </summary>
        [XmlElement(Order = 0)] public string key;
        [XmlElement(Order = 1)] public string value;
    }

    [XmlType(Namespace = "urn:Magento")]
    public class catalogProductAdditionalAttributesEntity
    {
        /// <summary>
        /// With a plain XmlElement on an array, each item is written as its own single_data
        /// element, with no wrapping array element.
        /// </summary>
        [XmlElement] public associativeEntity[] single_data;
    }

    [XmlType(Namespace = "urn:Magento")]
    public class catalogInventoryStockItemUpdateEntity
    {
        [XmlElement(Order = 0)] public string qty;
        [XmlElement(Order = 1)] public int is_in_stock;
        /// <summary>
        /// By XmlSerializer convention, is_in_stock is written only while this flag is true, so a
        /// caller must set it for either 0 or 1 to be sent. XmlIgnore keeps the flag itself out of
        /// the XML.
        /// </summary>
        [XmlIgnore] public bool is_in_stockSpecified;
    }

    [XmlType(Namespace = "urn:Magento")]
    public class catalogProductCreateEntity
    {
        [XmlElement(Order = 0)] public string[] categories;
        [XmlElement(Order = 1)] public string name;
        [XmlElement(Order = 2)] public string description;
        [XmlElement(Order = 3)] public string short_description;
        [XmlElement(Order = 4)] public string weight;
        [XmlElement(Order = 5)] public string status;
        [XmlElement(Order = 6)] public string price;
        [XmlElement(Order = 7)] public string special_price;
        [XmlElement(Order = 8)] public string tax_class_id;
        /// <summary>
        /// A null nested entity is left out of the message rather than written empty.
        /// </summary>
        [XmlElement(Order = 9)] public catalogProductAdditionalAttributesEntity additional_attributes;
        [XmlElement(Order = 10)] public catalogInventoryStockItemUpdateEntity stock_data;
    }

    [ServiceContract(Namespace = "urn:Magento", ConfigurationName = "srvMagento.PortType")]
    public interface PortType
    {
        /// <summary>
        /// ReplyAction "*" accepts a reply with any action. SupportFaults lets a SOAP fault come
        /// back through XmlSerializer and reach the caller as a FaultException.
        /// </summary>
        [OperationContract(ReplyAction = "*"), XmlSerializerFormat(SupportFaults = true)]
        string login(string username, string apiKey);

        [OperationContract(ReplyAction = "*"), XmlSerializerFormat(SupportFaults = true)]
        bool endSession(string sessionId);

        [OperationContract(ReplyAction = "*"), XmlSerializerFormat(SupportFaults = true)]
        int catalogProductCreate(string sessionId, string type, string set, string sku, catalogProductCreateEntity productData, string storeView);

        [OperationContract(ReplyAction = "*"), XmlSerializerFormat(SupportFaults = true)]
        bool catalogProductUpdate(string sessionId, string product, catalogProductCreateEntity productData, string storeView, string identifierType);
    }

    public class PortTypeClient : ClientBase<PortType>, PortType
    {
        public PortTypeClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        public string login(string username, string apiKey) => Channel.login(username, apiKey);

        public bool endSession(string sessionId) => Channel.endSession(sessionId);

        public int catalogProductCreate(string sessionId, string type, string set, string sku, catalogProductCreateEntity productData, string storeView) =>
            Channel.catalogProductCreate(sessionId, type, set, sku, productData, storeView);

        public bool catalogProductUpdate(string sessionId, string product, catalogProductCreateEntity productData, string storeView, string identifierType) =>
            Channel.catalogProductUpdate(sessionId, product, productData, storeView, identifierType);
    }
}
