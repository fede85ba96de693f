// Stand-in for the engine's legacy serialization: objects that write and read their own named
// values (IZalriLioSerializable) through a formatter, and the XML formatter of project files.
//
// XML layout: the root element (e.g. <Project type="SQLComparisonToolsProject" version="3">)
// holds one child element per value written, named as written. A value is its text; null has
// null="true"; an object has type (its registered name) and version attributes and holds its
// own values; a list has a type attribute and one <Item> per entry, each an object, an enum
// (type = the enum's registered name) or a primitive (type = string, int, long, bool, DateTime).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Linq;

namespace ZalriLio.Legacy.Serialization
{
    public interface IZalriLioSerializable
    {
        int Version { get; }
        bool Deserialize(int versionId, ISerializeFormatter formatter);
        void Serialize(ISerializeFormatter formatter);
    }

    public interface ISerializeFormatter
    {
        void AddType(string name, Type type);
        void Write(string name, Type type, object value, int version);
        void Write(string name, string value);
        void Write(string name, bool value);
        void Write(string name, int value);
        void Write(string name, long value);
        void Write(string name, DateTime value);
        void Write(string name, IList value);
        object ReadObject(string name);
        string ReadString(string name);
        string ReadString(string name, bool optional);
        bool ReadBool(string name);
        bool ReadBool(string name, bool optional);
        int ReadInt(string name);
        long ReadInt64(string name);
        DateTime ReadDateTime(string name);
        IList ReadList(string name);
        object DeserializeRootObject(string fileName, string rootName, string typeName);
    }

    public class SerializationException : Exception
    {
        public SerializationException() : base("The file does not hold a known project.")
        {
        }

        public SerializationException(string message) : base(message)
        {
        }
    }

    public class SerializationInvalidVersionException : SerializationException
    {
        public SerializationInvalidVersionException(string message) : base(message)
        {
        }
    }

    public class ResolutionEventHandlerArgs : EventArgs
    {
        public ResolutionEventHandlerArgs(Type type)
        {
            Type = type;
        }

        public Type Type { get; }
        public string Name { get; set; }
        public bool HasBeenHandled { get; set; }
    }

    public delegate void ResolutionEventHandler(object sender, ResolutionEventHandlerArgs eventArgs);

    /// <summary>Marks a field that a clone does not copy.</summary>
    [AttributeUsage(AttributeTargets.Field)]
    public class UnclonableAttribute : Attribute
    {
    }

    public class XMLSerializeFormatter : ISerializeFormatter
    {
        private readonly Dictionary<string, Type> types = new Dictionary<string, Type>();
        private readonly Dictionary<Type, string> names = new Dictionary<Type, string>();
        private XElement scope;

        /// <summary>Asked for the name to write a type under when none is registered.</summary>
        public event ResolutionEventHandler Resolver;

        public void AddType(string name, Type type)
        {
            types[name] = type;
            names[type] = name;
        }

        private string NameOf(Type type)
        {
            if (names.TryGetValue(type, out string name)) return name;
            var args = new ResolutionEventHandlerArgs(type);
            Resolver?.Invoke(this, args);
            if (args.HasBeenHandled) return args.Name;
            throw new SerializationException("The type " + type.FullName + " has no name to be written under.");
        }

        private Type TypeOf(string name)
        {
            if (name != null && types.TryGetValue(name, out Type type)) return type;
            throw new SerializationException("Unknown type '" + name + "'.");
        }

        // Writing

        public void SerializeRootObject(Stream stream, string rootName, object root, int version)
        {
            scope = new XElement(rootName);
            WriteObjectInto(scope, root.GetType(), root, version);
            using (XmlWriter writer = XmlWriter.Create(stream, new XmlWriterSettings { Encoding = Encoding.Unicode, Indent = true, CloseOutput = false }))
                new XDocument(scope).Save(writer);
        }

        private void WriteObjectInto(XElement element, Type type, object value, int version)
        {
            element.SetAttributeValue("type", NameOf(type));
            element.SetAttributeValue("version", version);
            if (value == null)
            {
                element.SetAttributeValue("null", true);
                return;
            }
            XElement outer = scope;
            scope = element;
            try
            {
                ((IZalriLioSerializable)value).Serialize(this);
            }
            finally
            {
                scope = outer;
            }
        }

        private XElement Child(string name)
        {
            scope.Element(name)?.Remove();
            var element = new XElement(name);
            scope.Add(element);
            return element;
        }

        public void Write(string name, Type type, object value, int version) => WriteObjectInto(Child(name), type, value, version);

        public void Write(string name, string value)
        {
            XElement element = Child(name);
            if (value == null) element.SetAttributeValue("null", true);
            else element.Value = value;
        }

        public void Write(string name, bool value) => Child(name).Value = value ? "true" : "false";

        public void Write(string name, int value) => Child(name).Value = value.ToString(CultureInfo.InvariantCulture);

        public void Write(string name, long value) => Child(name).Value = value.ToString(CultureInfo.InvariantCulture);

        public void Write(string name, DateTime value) => Child(name).Value = value.ToString("o", CultureInfo.InvariantCulture);

        public void Write(string name, IList value)
        {
            XElement element = Child(name);
            if (value == null)
            {
                element.SetAttributeValue("null", true);
                return;
            }
            element.SetAttributeValue("type", names.TryGetValue(value.GetType(), out string listName) ? listName : "ArrayList");
            foreach (object item in value)
            {
                var entry = new XElement("Item");
                element.Add(entry);
                if (item is IZalriLioSerializable serializable) WriteObjectInto(entry, item.GetType(), item, serializable.Version);
                else if (item is Enum)
                {
                    entry.SetAttributeValue("type", NameOf(item.GetType()));
                    entry.Value = item.ToString();
                }
                else
                {
                    entry.SetAttributeValue("type", item is string ? "string" : item is int ? "int" : item is long ? "long" : item is bool ? "bool" : item is DateTime ? "DateTime" :
                        throw new SerializationException("A list entry of type " + item?.GetType() + " cannot be written."));
                    entry.Value = item is DateTime d ? d.ToString("o", CultureInfo.InvariantCulture) : Convert.ToString(item, CultureInfo.InvariantCulture);
                }
            }
        }

        // Reading

        public object DeserializeRootObject(string fileName, string rootName, string typeName)
        {
            XElement root = XDocument.Load(fileName).Root;
            if (root.Name.LocalName != rootName || (string)root.Attribute("type") != typeName) return null;
            return ReadObjectFrom(root);
        }

        private object ReadObjectFrom(XElement element)
        {
            if ((bool?)element.Attribute("null") == true) return null;
            Type type = TypeOf((string)element.Attribute("type"));
            int version = (int?)element.Attribute("version") ?? 1;
            object value = Activator.CreateInstance(type, true);
            XElement outer = scope;
            scope = element;
            try
            {
                if (!((IZalriLioSerializable)value).Deserialize(version, this))
                    throw new SerializationInvalidVersionException("Version " + version + " of " + type.Name + " cannot be read.");
            }
            finally
            {
                scope = outer;
            }
            return value;
        }

        private XElement Find(string name, bool optional)
        {
            XElement element = scope.Element(name);
            if (element == null && !optional) throw new SerializationException("The value '" + name + "' is missing.");
            return element;
        }

        public object ReadObject(string name) => ReadObjectFrom(Find(name, false));

        public string ReadString(string name) => ReadString(name, false);

        public string ReadString(string name, bool optional)
        {
            XElement element = Find(name, optional);
            return element == null || (bool?)element.Attribute("null") == true ? null : element.Value;
        }

        public bool ReadBool(string name) => ReadBool(name, false);

        public bool ReadBool(string name, bool optional)
        {
            XElement element = Find(name, optional);
            return element != null && XmlConvert.ToBoolean(element.Value);
        }

        public int ReadInt(string name) => (int)ReadInt64(name);

        public long ReadInt64(string name) => long.Parse(Find(name, false).Value, CultureInfo.InvariantCulture);

        public DateTime ReadDateTime(string name) => DateTime.Parse(Find(name, false).Value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);

        public IList ReadList(string name)
        {
            XElement element = Find(name, true);
            if (element == null || (bool?)element.Attribute("null") == true) return null;
            string listName = (string)element.Attribute("type");
            IList list = listName != null && types.TryGetValue(listName, out Type listType) ? (IList)Activator.CreateInstance(listType) : new ArrayList();
            foreach (XElement item in element.Elements("Item"))
            {
                string type = (string)item.Attribute("type");
                switch (type)
                {
                    case "string": list.Add(item.Value); break;
                    case "int": list.Add(int.Parse(item.Value, CultureInfo.InvariantCulture)); break;
                    case "long": list.Add(long.Parse(item.Value, CultureInfo.InvariantCulture)); break;
                    case "bool": list.Add(XmlConvert.ToBoolean(item.Value)); break;
                    case "DateTime": list.Add(DateTime.Parse(item.Value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)); break;
                    default:
                        Type itemType = TypeOf(type);
                        list.Add(itemType.IsEnum ? Enum.Parse(itemType, item.Value) : ReadObjectFrom(item));
                        break;
                }
            }
            return list;
        }
    }
}

namespace ZalriLio.SQLCompare.Engine.IO
{
    /// <summary>
    /// A file written through a side file (name + ".mirror") that replaces the target when it is
    /// closed without aborting, so a reader never sees a half-written file.
    /// </summary>
    public class MirrorFile : IDisposable
    {
        private readonly string fileName;
        private FileStream stream;

        public MirrorFile(string fileName, Encoding encoding)
        {
            this.fileName = fileName;
            Encoding = encoding;
        }

        /// <summary>The encoding the caller writes the file in.</summary>
        public Encoding Encoding { get; }

        public Stream Open()
        {
            stream = new FileStream(fileName + ".mirror", FileMode.Create, FileAccess.Write);
            return stream;
        }

        public void Close(bool abort)
        {
            if (stream == null) return;
            stream.Dispose();
            stream = null;
            if (!abort)
            {
                File.Copy(fileName + ".mirror", fileName, true);
            }
            File.Delete(fileName + ".mirror");
        }

        public void Dispose()
        {
            Close(true);
        }
    }
}
