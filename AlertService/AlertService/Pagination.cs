/*
 * Empty type that XmlSerializer maps into the AlertData data-contract XML namespace.
 */
namespace AlertService {

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://schemas.datacontract.org/2004/07/AlertData")]
    public class Pagination {
    }
}
