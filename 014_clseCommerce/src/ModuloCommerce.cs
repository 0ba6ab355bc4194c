/*
 * Declares DisplayEvent, a callback signature that takes a text message and a flag saying whether
 * that message reports an error.
 */
using System.Web;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Net.Http;
using System.Web.Script.Serialization;
using clseCommerce.Classes;
using clseCommerce.Classes.JSON;
using clseCommerce.Classes.JSON.EComPlus;
using System.Security.Cryptography;

namespace clseCommerce
{
    public delegate void DisplayEvent(string sTexto, bool bErro);




}
