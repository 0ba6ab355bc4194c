using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Reflection;
using System.Web.Script.Serialization;

namespace clseCommerce.Classes
{
    #region CustomJavaScriptSerializer

    /// <summary>
    /// Base class for converters that serialize the public properties of the derived type
    /// through the <see cref="JavaScriptSerializer"/>.
    /// 
    /// Specialities to know: 
    /// - The first letter of the serialized property name is lower case unless configured otherwise
    /// - Only properties are serialized
    /// </summary>
    public abstract class CustomJavaScriptSerializer : JavaScriptConverter
    {
        #region Static Methods

        /// <summary>
        /// Returns a list of all converters that need to be registered in the serializer.
        /// </summary>
        public static IEnumerable<CustomJavaScriptSerializer> ConvertersToRegister
        {
            get
            {
                // Holds one instance per derived converter type, registered by the first
                // constructor call of that type.
                lock (sync)
                {
                    return convertersToRegister.Values.ToList();
                }
            }
        }

        #endregion
        #region Member Variables

        /// <summary>
        /// Shared across all derived types. Entries are never removed, so each type's first
        /// instance stays alive for the process lifetime.
        /// </summary>
        private static Dictionary<Type, CustomJavaScriptSerializer> convertersToRegister = new Dictionary<Type, CustomJavaScriptSerializer>();
        private static readonly Object sync = new Object();

        #endregion

        /// <summary>
        /// Gets a reference to the <b>JsonClassAttribute</b> attached to the current serializer.
        /// </summary>
        protected JsonClassAttribute ClassAttribute { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="CustomJavaScriptSerializer"/> class.
        /// </summary>
        public CustomJavaScriptSerializer()
        {
            // Checked under the lock, so the first instance of a type registers once. Later
            // instances return early and keep ClassAttribute null, and any serialize or
            // deserialize through them throws NullReferenceException.
            var type = this.GetType();
            lock (sync)
            {
                if (convertersToRegister.ContainsKey(type))
                    return;
                // Falls back to a default attribute: lower-case first letter, and null values
                // skipped.
                ClassAttribute = this.GetType().GetCustomAttributes(typeof(JsonClassAttribute), true).FirstOrDefault() as JsonClassAttribute ?? new JsonClassAttribute();
                convertersToRegister[type] = this;
            }
        }

        /// <summary>
        /// Serializes the specified object into a JSON string.
        /// </summary>
        public static string JsonSerialize(object obj)
        {
            // A new serializer per call, registering every converter created so far. Types whose
            // converter was never instantiated use default serialization.
            var s = new JavaScriptSerializer();
            s.RegisterConverters(ConvertersToRegister);
            // Raises the default length limit so large payloads do not fail.
            s.MaxJsonLength = Int32.MaxValue;
            return s.Serialize(obj);
        }

        /// <summary>
        /// Deserializes the specified input into an object of the given type.
        /// </summary>
        public static object JsonDeserialize(string input, Type targetType)
        {
            var s = new JavaScriptSerializer();
            s.RegisterConverters(ConvertersToRegister);
            s.MaxJsonLength = Int32.MaxValue;
            return s.Deserialize(input, targetType);
        }

        /// <summary>
        /// Deserializes the specified input into an object of the given type.
        /// </summary>
        public static T JsonDeserialize<T>(string input)
        {
            return (T)JsonDeserialize(input, typeof(T));
        }

        /// <summary>
        /// Serializes the instance into a json string.
        /// </summary>
        /// <returns></returns>
        public string ToJson()
        {
            return JsonSerialize(this);
        }

        /// <summary>
        /// Gets a read-only <see cref="T:System.Collections.Generic.IEnumerable`1"/> of supported Types by the serializer.
        /// </summary>
        [ScriptIgnore]
        public override IEnumerable<Type> SupportedTypes
        {
            get
            {
                // Each converter handles only its own runtime type, so derived models convert
                // themselves rather than other classes.
                return new ReadOnlyCollection<Type>(new List<Type>
                {
                    this.GetType()
                });
            }
        }

        /// <summary>
        /// Serializes an object into a json object.
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="serializer"></param>
        /// <returns></returns>
        public override IDictionary<String, Object> Serialize(Object obj, JavaScriptSerializer serializer)
        {
            var dict = new Dictionary<string, Object>();
            // A null object serializes to an empty JSON object, not to null.
            if (obj == null)
                return dict;

            var flags = BindingFlags.Instance | BindingFlags.Public;
            // Reflects on the converter's type, not on obj. This works because SupportedTypes
            // limits obj to that same type.
            foreach (var property in this.GetType().GetProperties(flags))
            {
                var serialized = GetSerializedProperty(obj, property);
                // An empty key means skipped (unreadable, ignored or null), so those properties
                // are left out of the output.
                if (!String.IsNullOrEmpty(serialized.Key))
                    dict[serialized.Key] = serialized.Value;
            }
            return dict;
        }

        /// <summary>
        /// Converts a json object into an object.
        /// </summary>
        /// <param name="dictionary"></param>
        /// <param name="type"></param>
        /// <param name="serializer"></param>
        /// <returns></returns>
        public override object Deserialize(IDictionary<string, object> dictionary, Type type, JavaScriptSerializer serializer)
        {
            if (dictionary == null)
                throw new ArgumentNullException("dictionary");
            if (type == null)
                throw new ArgumentNullException("type");
            if (serializer == null)
                throw new ArgumentNullException("serializer");
            // Needs a public parameterless constructor on the target type. Keys with no matching
            // property are dropped silently.
            var instance = Activator.CreateInstance(type);
            var flags = BindingFlags.Instance | BindingFlags.Public;
            foreach (var property in this.GetType().GetProperties(flags))
            {
                SetDerializedProperty(instance, property, dictionary, serializer);
            }
            return instance;
        }

        /// <summary>
        /// Converts an object to json data. Returns an empty pair if the attached <see cref="PropertyInfo"/> is not readable.
        /// </summary>
        /// <param name="obj">The object instance.</param>
        /// <param name="property">The property to serialize.</param>
        /// <returns></returns>
        protected virtual KeyValuePair<string, object> GetSerializedProperty(Object obj, PropertyInfo property)
        {
            var r = new KeyValuePair<string, object>();
            if (property == null || !property.CanRead)
                return r;

            var value = property.GetValue(obj);
            // Nulls are dropped before attribute lookup unless the class attribute allows them.
            if (value == null && !ClassAttribute.SerializeNullValues)
                return r;

            var customattr = GetJsonPropertyAttribute(property);
            if (customattr == null || customattr.Ignored)
                return r;
            // UseToString is serialize-only. Deserialization skips such properties, so they never
            // round-trip.
            if (value != null && customattr.UseToString)
                value = value.ToString();

            return new KeyValuePair<string, object>(customattr.PropertyName, value);
        }

        /// <summary>
        /// Converts a json object to an object and sets the value on an instance.
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="property"></param>
        /// <param name="dictionary"></param>
        /// <param name="serializer"></param>
        public virtual void SetDerializedProperty(object obj, PropertyInfo property, IDictionary<string, object> dictionary, JavaScriptSerializer serializer)
        {
            if (obj == null || property == null || !property.CanWrite || dictionary == null || serializer == null)
                return;

            var customattr = GetJsonPropertyAttribute(property);
            // Ignored or ToString properties are not read back.
            if (customattr == null || customattr.Ignored || customattr.UseToString)
                return;

            var propertyname = customattr.PropertyName;
            // Lookup is by the mapped name after first-letter lowering and is case-sensitive, so
            // "Sku" in JSON does not fill a property mapped to "sku".
            if (!dictionary.ContainsKey(propertyname))
                return;

            var value = dictionary[propertyname];
            // The serializer converts nested values such as lists and dictionaries into the
            // property's type, and throws when the types are incompatible.
            var convertedValue = serializer.ConvertToType(value, property.PropertyType);
            property.SetValue(obj, convertedValue);
        }

        /// <summary>
        /// Returns or creates a new instance of the attached <see cref="JsonPropertyAttribute"/> of a property.
        /// </summary>
        /// <param name="property">The property.</param>
        /// <returns></returns>
        protected JsonPropertyAttribute GetJsonPropertyAttribute(PropertyInfo property)
        {
            if (property == null)
                throw new ArgumentNullException("property");

            var attrs = property.GetCustomAttributes(true);
            JsonPropertyAttribute attr = null;
            bool ignored = false;
            foreach (var a in attrs)
            {
                if (a is ScriptIgnoreAttribute)
                    ignored = true;
                if (a is JsonPropertyAttribute)
                    attr = (JsonPropertyAttribute)a;
            }
            // A fresh attribute is made when none is attached, so later changes never touch a
            // shared attribute instance.
            var customattr = attr ?? new JsonPropertyAttribute();
            // ScriptIgnore marks the property ignored even when a JsonProperty attribute says
            // otherwise.
            customattr.Ignored |= ignored;
            bool explicitName = attr != null && !String.IsNullOrWhiteSpace(attr.PropertyName);

            // Wenn kein Property-name gesetzt ist, heißt der einfach so wie die C#-Prop.
            if (String.IsNullOrWhiteSpace(customattr.PropertyName))
            {
                // PropertyName is written back into the attached attribute instance, so later
                // calls see it set.
                customattr.PropertyName = property.Name;
            }

            // Anzeigenamen aufbereiten
            if (!ClassAttribute.DoNotLowerCaseFirstLetter)
            {
                // An explicit name is never lowered, so JsonProperty("SKU") stays "SKU" while a
                // property named Sku becomes "sku".
                if (!explicitName)
                {
                    string fc = customattr.PropertyName.Substring(0, 1).ToLowerInvariant();
                    if (customattr.PropertyName.Length > 1)
                    {
                        fc += customattr.PropertyName.Substring(1);
                    }
                    customattr.PropertyName = fc;
                }
            }

            return customattr;
        }
    }
    #endregion
    #region ClassAttribute

    /// <summary>
    /// The <see cref="JsonClassAttribute"/> attribute can be attached to inherited serializer objects 
    /// to globally configure the serializer.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class JsonClassAttribute : Attribute
    {
        /// <summary>
        /// Gets or sets whether the first letter of the serialized property names is kept as it is instead of lower case.
        /// </summary>
        public bool DoNotLowerCaseFirstLetter { get; set; }

        /// <summary>
        /// Gets or sets whether properties with null values are serialized.
        /// </summary>
        public bool SerializeNullValues { get; set; }
    }
    #endregion
    #region PropertyAttribute

    /// <summary>
    /// The <see cref="JsonPropertyAttribute"/> can be attached to a <see cref="PropertyInfo"/> to specify object creation.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class JsonPropertyAttribute : Attribute
    {
        /// <summary>
        /// Gets or sets a value telling you if the property is ignored by the serializer. Also set by the "ScriptIgnore" - attribute.
        /// </summary>
        public bool Ignored { get; set; }

        /// <summary>
        /// Gets or sets the propertyname of the serialized json object.
        /// </summary>
        public string PropertyName { get; set; }

        /// <summary>
        /// Gets or sets a value telling you if the serializer calls "ToString()" on the value before serialization.
        /// </summary>
        public bool UseToString { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="JsonPropertyAttribute"/> class.
        /// </summary>
        public JsonPropertyAttribute() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="JsonPropertyAttribute"/> class with
        /// the defined name for the serialized property.
        /// </summary>
        /// <param name="propertyName">Name to be used for serialization</param>
        public JsonPropertyAttribute(string propertyName)
        {
            this.PropertyName = propertyName;
        }
    }
    #endregion
}
