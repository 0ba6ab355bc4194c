// The namespaces the SOAP channel (clsMagento.cs) imports; it uses no type of theirs, and no file holds one.
namespace Auxiliares.Extensoes { }
namespace clseCommerce.Classes.JSON.Category_Tree { }
namespace clseCommerce.Classes.JSON.Category { }
