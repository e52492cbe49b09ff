// Stand-in for the outside report engine (C1.Win.FlexReport): see README.md. Written from its callers.
// The report definition as XML: every report object writes its public settable properties and
// its owned objects and collections, so the same code copies definitions deeply (undo
// snapshots, clones, AssignFrom) and serializes fields (clipboard).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using C1.Win.C1Document.Serialization;

namespace C1.Win.FlexReport.Serialization
{
    /// <summary>Writes and reads report objects as XML elements.</summary>
    public class C1ReportSerializer
    {
        public bool EmbedSubReports { get; set; } = true;
        public bool EmbedImages { get; set; } = true;

        public void Serialize(XmlWriter writer, object obj, string rootName)
        {
            var root = new XElement(rootName);
            var w = new C1WriterBase(root, this);
            if (obj is IC1Serializable s) s.Serialize(w);
            else Definition.WriteProperties(root, obj, this);
            root.WriteTo(writer);
            writer.Flush();
        }

        public void Deserialize(XDocumentWrapper.Node node, object obj)
        {
            if (node?.Element == null) return;
            if (obj is IC1Serializable s) s.Deserialize(new C1ReaderBase(node.Element));
            else Definition.ReadProperties(node.Element, obj);
        }
    }

    internal static class Definition
    {
        private static readonly Assembly Asm = typeof(Definition).Assembly;

        internal static Type FindType(string name)
            => string.IsNullOrEmpty(name) ? null : Asm.GetType(name, false) ?? typeof(Image).Assembly.GetType(name, false) ?? Type.GetType(name, false);

        private static bool IsOwned(Type t) => t.Assembly == Asm && t.IsClass && !typeof(Delegate).IsAssignableFrom(t);

        private static IEnumerable<PropertyInfo> Props(Type t)
            => t.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.GetIndexParameters().Length == 0 && p.GetGetMethod() != null && !Attribute.IsDefined(p, typeof(XmlIgnoreAttribute), true))
                .GroupBy(p => p.Name).Select(g => g.First());

        /// <summary>Scalars as invariant text; null when the value is not a scalar.</summary>
        private static string ToText(object v, C1ReportSerializer s)
        {
            switch (v)
            {
                case null: return null;
                case string str: return str;
                case Enum e: return Convert.ToInt64(e).ToString(CultureInfo.InvariantCulture);
                // A known colour by name, so a copy equals the original (Color.Black == copy).
                case Color c: return c.IsEmpty ? "" : c.IsKnownColor ? c.Name : c.ToArgb().ToString(CultureInfo.InvariantCulture);
                case Font f: return string.Format(CultureInfo.InvariantCulture, "{0};{1};{2}", f.Name, f.Size, (int)f.Style);
                case double[] d: return string.Join(",", d.Select(x => x.ToString("R", CultureInfo.InvariantCulture)));
                case string[] sa: return string.Join("\u001f", sa);
                case Image img:
                    if (s != null && !s.EmbedImages) return null;
                    using (var ms = new MemoryStream()) { img.Save(ms, System.Drawing.Imaging.ImageFormat.Png); return Convert.ToBase64String(ms.ToArray()); }
                case IConvertible cv: return cv.ToString(CultureInfo.InvariantCulture);
            }
            return null;
        }

        private static bool IsScalar(Type t)
            => t.IsPrimitive || t.IsEnum || t == typeof(string) || t == typeof(decimal) || t == typeof(Color) || t == typeof(Font)
            || t == typeof(double[]) || t == typeof(string[]) || typeof(Image).IsAssignableFrom(t) || t == typeof(DateTime);

        private static object FromText(string text, Type t)
        {
            t = Nullable.GetUnderlyingType(t) ?? t;
            if (t == typeof(string)) return text;
            if (t.IsEnum) return Enum.ToObject(t, long.Parse(text, CultureInfo.InvariantCulture));
            if (t == typeof(Color)) return text.Length == 0 ? Color.Empty : int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out var argb) ? Color.FromArgb(argb) : Color.FromName(text);
            if (t == typeof(Font))
            {
                var p = text.Split(';');
                return new Font(p[0], float.Parse(p[1], CultureInfo.InvariantCulture), (FontStyle)int.Parse(p[2], CultureInfo.InvariantCulture));
            }
            if (t == typeof(double[])) return text.Length == 0 ? new double[0] : text.Split(',').Select(x => double.Parse(x, CultureInfo.InvariantCulture)).ToArray();
            if (t == typeof(string[])) return text.Length == 0 ? new string[0] : text.Split('\u001f');
            if (typeof(Image).IsAssignableFrom(t)) return Image.FromStream(new MemoryStream(Convert.FromBase64String(text)));
            return Convert.ChangeType(text, t, CultureInfo.InvariantCulture);
        }

        /// <summary>Writes obj as element name (with its runtime type).</summary>
        internal static XElement WriteObject(string name, object obj, C1ReportSerializer s)
        {
            var e = new XElement(name);
            if (obj == null) { e.SetAttributeValue("null", "1"); return e; }
            e.SetAttributeValue("type", obj.GetType().FullName);
            var text = ToText(obj, s);
            if (text != null || IsScalar(obj.GetType())) { e.SetAttributeValue("v", text); return e; }
            // A subreport that is not embedded is left out: it reads back as none.
            if (obj is C1FlexReport && s != null && !s.EmbedSubReports) { e.SetAttributeValue("null", "1"); return e; }
            WriteProperties(e, obj, s);
            return e;
        }

        internal static void WriteProperties(XElement e, object obj, C1ReportSerializer s)
        {
            if (obj is IList list)
            {
                foreach (var item in list) e.Add(WriteObject("Item", item, s));
                return;
            }
            foreach (var p in Props(obj.GetType()))
            {
                var v = p.GetValue(obj, null);
                bool settable = p.GetSetMethod() != null;
                if (!settable && (v == null || !IsOwned(v.GetType()) && !(v is IList))) continue;
                if (!settable && IsScalar(p.PropertyType)) continue;
                e.Add(WriteObject(p.Name, v, s));
            }
        }

        /// <summary>Reads an element written by WriteObject; existing is reused when given.</summary>
        internal static object ReadObject(XElement e, Type declared, object existing)
        {
            if ((string)e.Attribute("null") == "1") return null;
            var t = FindType((string)e.Attribute("type")) ?? declared;
            var v = e.Attribute("v");
            if (v != null) return FromText(v.Value, t);
            if (IsScalar(t)) return null;
            if (t.IsArray)
            {
                var items = e.Elements("Item").Select(i => ReadObject(i, t.GetElementType(), null)).ToArray();
                var arr = Array.CreateInstance(t.GetElementType(), items.Length);
                for (int i = 0; i < items.Length; i++) arr.SetValue(items[i], i);
                return arr;
            }
            var obj = existing != null && existing.GetType() == t ? existing : Activator.CreateInstance(t, true);
            ReadProperties(e, obj);
            return obj;
        }

        internal static void ReadProperties(XElement e, object obj)
        {
            if (obj is IList list && !(obj is Array))
            {
                list.Clear();
                foreach (var item in e.Elements("Item")) list.Add(ReadObject(item, typeof(object), null));
                return;
            }
            var props = Props(obj.GetType()).ToDictionary(p => p.Name);
            foreach (var pe in e.Elements())
            {
                if (!props.TryGetValue(pe.Name.LocalName, out var p)) continue;
                var cur = p.GetValue(obj, null);
                if (p.GetSetMethod() == null)
                {
                    if (cur != null) ReadProperties(pe, cur);
                    continue;
                }
                p.SetValue(obj, ReadObject(pe, p.PropertyType, cur), null);
            }
        }

        /// <summary>A deep copy through the definition XML.</summary>
        internal static T Copy<T>(T obj) where T : class
            => obj == null ? null : (T)ReadObject(WriteObject("Copy", obj, null), obj.GetType(), null);

        /// <summary>Copies the definition of src into dest (same type).</summary>
        internal static void Assign(object dest, object src)
        {
            if (src == null || dest == null) return;
            var e = new XElement("Copy");
            WriteProperties(e, src, null);
            ReadProperties(e, dest);
        }
    }
}

namespace C1.Win.C1Document.Serialization
{
    /// <summary>An object that writes and reads its own XML.</summary>
    public interface IC1Serializable
    {
        void Serialize(C1WriterBase writer);
        void Deserialize(C1ReaderBase reader);
        void ReadProp(C1ReaderBase reader);
    }

    public class C1WriterBase
    {
        private readonly XElement _e;
        private readonly FlexReport.Serialization.C1ReportSerializer _s;
        internal C1WriterBase(XElement e, FlexReport.Serialization.C1ReportSerializer s) { _e = e; _s = s; }

        /// <summary>Writes the items of a list as child elements of an element named name.</summary>
        public void WriteCollection(string name, IEnumerable items, bool a, bool b, bool c, bool d)
        {
            var ce = new XElement(name);
            if (items != null)
                foreach (var item in items) ce.Add(FlexReport.Serialization.Definition.WriteObject("Item", item, _s));
            _e.Add(ce);
        }
    }

    /// <summary>Reads the property elements of an object one after another.</summary>
    public class C1ReaderBase
    {
        private readonly XElement _owner;
        private XElement _current;
        private bool _started;
        internal C1ReaderBase(XElement e) { _owner = e; }

        /// <summary>Moves to the next property element; false when there is none.</summary>
        public bool ReadProp()
        {
            _current = _started ? _current?.ElementsAfterSelf().FirstOrDefault() : _owner;
            _started = true;
            return _current != null;
        }

        public void ReadCollection(IList list)
        {
            if (_current == null) return;
            foreach (var item in _current.Elements("Item"))
                list.Add(FlexReport.Serialization.Definition.ReadObject(item, typeof(object), null));
        }
    }

    /// <summary>An XML document read from a stream.</summary>
    public class XDocumentWrapper
    {
        public class Node
        {
            internal XElement Element;
            public Node GetFirstChild() => new Node { Element = Element?.Elements().FirstOrDefault() };
        }

        public Node Root { get; private set; }

        public static XDocumentWrapper FromStream(Stream stream)
            => new XDocumentWrapper { Root = new Node { Element = XDocument.Load(stream).Root } };
    }
}
