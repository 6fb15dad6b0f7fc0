/*
 * Stores objects as XML records, one file per type named after the type, in the folder held by
 * MyDataBase.DATAPATH. MyDataBase is a static facade whose calls forward to one shared
 * XmlDataBase. That store is created by the MyDataBase constructor or by setting DATAPATH, and one
 * of these must run before any static call. XmlDataBase serializes each object with XmlSerializer
 * and copies its content into an element named after the type under the MyData root. It finds
 * records by XPath on a child element's text, by default ObjKey. ObjectPara reads the type name
 * and property values by reflection, and these supply the file name and the record key.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using System.Xml;
using System.Xml.Serialization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLDB
{
    public class MyDataBase
    {
        /// <summary>
        /// Shared by every static method below. It stays null until the constructor or the DATAPATH
        /// setter assigns it, so static calls made before then throw.
        /// </summary>
        private static DataBase database;

        /// <summary>
        /// Defaults to the executable's startup folder. XmlDataBase builds every file path from
        /// this value, not from the path given to its constructor.
        /// </summary>
        private static string _dbpath = System.Windows.Forms.Application.StartupPath;

        public static string DATAPATH
        {
            get
            {
                return _dbpath;
            }

            set
            {
                _dbpath = value;
                // Replacing the store here also creates the new folder if it is missing, because
                // the XmlDataBase constructor checks the path.
                database = new XmlDataBase(DATAPATH);
            }
        }



        public MyDataBase()
        {
            // Each new instance replaces the shared store with one built for the current DATAPATH.
            database = new XmlDataBase(DATAPATH);
        }

        /// <summary>
        /// Returns 1 when the object is stored, or 0 when a record with the same ObjKey already
        /// exists.
        /// </summary>
        public static  int Insert<T>(T _t)
        {
            return database.Insert<T>(_t);
        }

        /// <summary>
        /// Looks up by the Name element and returns the first match, or default(T) when there is
        /// none.
        /// </summary>
        public static T Select<T>(string name)
        {
            return database.Select<T>(name);
        }

        public static List<T> Select<T>(string pty, string value)
        {
            return database.Select<T>(pty, value);
        }

        public static List<T> SelectAll<T>()
        {
            return database.SelectAll<T>();
        }

        /// <summary>
        /// key names the single element to rewrite; records are still found by ObjKey.
        /// </summary>
        public static int Update<T>(T _t, string key)
        {
            return database.Update<T>(_t, key);
        }

        public static int Update<T>(T _t)
        {
            return database.Update<T>(_t);
        }

        public static int Delete<T>(T _t)
        {
            return database.Delete<T>(_t);
        }
    }

    /// <summary>
    /// Each call reads the whole type file into an XmlDocument, changes it in memory, and saves it
    /// back only when a record was added, changed or removed.
    /// </summary>
    public class XmlDataBase : DataBase
    {
        /// <summary>
        /// Name of the root element in every file; the constructor sets it once.
        /// </summary>
        private string Myroot;
        /// <summary>
        /// Names the property that GetKeyValue reads for the record key, while the XPath lookups
        /// pass the element name ObjKey as a literal.
        /// </summary>
        public static string ObjectKey = "ObjKey";

        private void CheckPath(string path)
        {
            if (!System.IO.Directory.Exists(path))
            {
                System.IO.Directory.CreateDirectory(path);
            }
        }

        /// <summary>
        /// A missing file is created on disk with only the declaration and an empty root, so even a
        /// Select leaves a file behind for its type.
        /// </summary>
        private XmlDocument ReadFile(string fn)
        {
            var mydoc = new XmlDocument();
            if (System.IO.File.Exists(fn))
            {
                mydoc.Load(fn);
            }
            else
            {
                var dec = mydoc.CreateXmlDeclaration("1.0", "utf-8", null);
                var node = mydoc.CreateElement(Myroot);
                mydoc.AppendChild(dec);
                mydoc.AppendChild(node);
                mydoc.Save(fn);//创建文件
            }

            return mydoc;
        }
        public XmlDataBase(string path)
        {
            Myroot = "MyData";
            CheckPath(path);//檢查路徑是否存在,不存在即創建
        }

        /// <summary>
        /// Writes an empty store to the given full file path and overwrites any file already there.
        /// </summary>
        public void CreateData(string path)
        {
            var mydoc = new XmlDocument();
            var dec = mydoc.CreateXmlDeclaration("1.0", "utf-8", null);
            var node = mydoc.CreateElement(Myroot);
            mydoc.AppendChild(dec);
            mydoc.AppendChild(node);
            mydoc.Save(path);
        }

        /// <summary>
        /// Matches every element named objName at any depth below the node it runs on that has a
        /// KEY child whose text equals Value. For example, Book, 7 and ObjKey give
        /// descendant::Book[ObjKey='7']. objName and KEY go in unquoted, so they must be valid
        /// XPath names.
        /// </summary>
        private string GetXpath(string objName, string Value, string KEY = "ObjKey")
        {
            return $"descendant::{objName}[{KEY}={XpathLiteral(Value)}]";
        }

        /// <summary>
        /// An XPath string literal has no escape character. The value is wrapped in single quotes
        /// when it has none, in double quotes when it has single but no double quotes, and is
        /// otherwise joined by concat. For a'b"c the last branch gives concat('a',"'",'b"c').
        /// </summary>
        private static string XpathLiteral(string value)
        {
            if (value == null)
                return "''";
            if (!value.Contains("'"))
                return "'" + value + "'";
            if (!value.Contains("\""))
                return "\"" + value + "\"";
            return "concat('" + value.Replace("'", "',\"'\",'") + "')";
        }

        /// <summary>
        /// The type needs a public ObjKey property, because GetKeyValue reads it by name. Returns 0
        /// without writing when a record with the same key text already exists.
        /// </summary>
        public int Insert<T>(T obj)
        {
            string fn;
            ObjectPara<T> p = new ObjectPara<T>(obj);
            fn = MyDataBase.DATAPATH + "\\" + p.ObjName + ".xml";
            var mydoc = ReadFile(fn);
            var node = mydoc.SelectSingleNode(Myroot);//根节点
            string key = Conversions.ToString(p.GetKeyValue(ObjectKey));
            var subnode = node.SelectSingleNode(GetXpath(p.ObjName, key, "ObjKey"));
            if (subnode != null)
                return 0;
            var NEWMYDOC = new XmlDocument();
            NEWMYDOC.LoadXml(XmlSerializer(obj));
            // The serializer writes the object under its own root element. Only that element's
            // children are copied into a new element named after the type, so every record
            // inserted here is named ObjName.
            var SUBSUBNODE = mydoc.CreateElement(p.ObjName);
            SUBSUBNODE.InnerXml = NEWMYDOC.FirstChild.InnerXml;
            node.AppendChild(SUBSUBNODE);
            mydoc.Save(fn);
            return 1;
        }

        /// <summary>
        /// Returns the object as an indented XML fragment with CRLF line breaks and no declaration,
        /// so FirstChild of the loaded result is the object's element.
        /// </summary>
        public static string XmlSerializer<T>(T OBJ)
        {
            var sb = new StringBuilder();
            // Built for the runtime type, which names the store's file, so an object passed as its
            // base type is written too.
            var serializer = new XmlSerializer(OBJ == null ? typeof(T) : OBJ.GetType());
            var settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.IndentChars = "    ";
            settings.NewLineChars = Constants.vbCrLf;
            settings.Encoding = Encoding.UTF8;
            settings.OmitXmlDeclaration = true;//流化标题中不要包含 XML 声明。
            using (var writer = XmlWriter.Create(sb, settings))
            {
                var ns = new XmlSerializerNamespaces();
                // Mapping an empty prefix to an empty namespace stops the serializer from adding
                // xsi and xsd declarations to the root.
                ns.Add(string.Empty, string.Empty);
                serializer.Serialize(writer, OBJ, ns);
                writer.Close();
            }

            return sb.ToString();
        }

        /// <summary>
        /// The outer element must carry the name XmlSerializer expects for T, which by default is
        /// the type name, or Deserialize throws.
        /// </summary>
        public static T XmlDeserialize<T>(string XML)
        {
            using (var sr = new StringReader(XML))
            {
                var XMLsettings = new XmlReaderSettings();
                using (var xr = XmlReader.Create(sr, XMLsettings))
                {
                    var xs = new XmlSerializer(typeof(T));
                    return (T)xs.Deserialize(xr);
                }
            }
        }


        /// <summary>
        /// Returns every record in T's file that deserializes as T. Records that throw are skipped,
        /// and a new or empty file gives an empty list.
        /// </summary>
        public List<T> SelectAll<T>()
        {
            var Objs = new List<T>();
            var p = new ObjectPara<T>();
            string fn = MyDataBase.DATAPATH + "\\" + p.ObjName + ".xml";
            var mydoc = ReadFile(fn);
            var node = mydoc.SelectSingleNode(Myroot);
            foreach (XmlNode n in node.ChildNodes)
            {
                try
                {
                    Objs.Add(XmlDeserialize<T>(n.OuterXml));
                }
                catch (Exception)
                {
                }
            }

            return Objs;
        }

        public T Select<T>(string Name)
        {
            var l = Select<T>("Name", Name);
            if (l.Count > 0)
                return l[0];
            else
            {
                return default;
            }
        }

        /// <summary>
        /// pro goes unquoted into the XPath as an element name, while v is quoted. Matching records
        /// come back in document order, and any record that fails to deserialize is dropped.
        /// </summary>
        public List<T> Select<T>(string pro, string v)
        {
            var p = new ObjectPara<T>();
            string fn = MyDataBase.DATAPATH + "\\" + p.ObjName + ".xml";
            var mydoc = ReadFile(fn);
            var node = mydoc.SelectSingleNode(Myroot);//根节点
            var tl = node.SelectNodes(GetXpath(p.ObjName, v, pro));
            var ol = new List<T>();
            if (tl != null)
            {
                foreach (XmlNode t in tl)
                {
                    try
                    {
                        ol.Add(XmlDeserialize<T>(t.OuterXml));
                    }
                    catch (Exception)
                    {
                    }
                }
            }

            return ol;
        }

        /// <summary>
        /// Every record whose ObjKey text matches the object's key gets the object's freshly
        /// serialized content. Returns how many records were replaced; the file is not saved when
        /// none match.
        /// </summary>
        public int Update<T>(T obj)
        {
            var ObjDef = new ObjectPara<T>(obj);
            string fn = MyDataBase.DATAPATH + "\\" + ObjDef.ObjName + ".xml";
            var mydoc = ReadFile(fn);
            string key = Conversions.ToString(ObjDef.GetKeyValue(ObjectKey));
            var node = mydoc.SelectSingleNode(Myroot);

            int Rs = 0;
            var tl = node.SelectNodes(GetXpath(ObjDef.ObjName, key, "ObjKey"));
            if (tl != null && tl.Count > 0)
            {
                var NEWMYDOC = new XmlDocument();
                NEWMYDOC.LoadXml(XmlSerializer(obj));
                foreach (XmlNode XnodeR in tl)
                {
                    // The record element itself is kept, so its name stays the same and only its
                    // children change.
                    XnodeR.InnerXml = NEWMYDOC.FirstChild.InnerXml;
                    Rs += 1;
                }

                mydoc.Save(fn);
            }

            return Rs;
        }

        /// <summary>
        /// Returns the number of records changed, or 0 with no save when none match.
        /// </summary>
        public int Update<T>(T obj, string key)
        {
            var ObjDef = new ObjectPara<T>(obj);
            string fn = MyDataBase.DATAPATH + "\\" + ObjDef.ObjName + ".xml";
            var mydoc = ReadFile(fn);
            string objKey = Conversions.ToString(ObjDef.GetKeyValue(ObjectKey));
            var node = mydoc.SelectSingleNode(Myroot);

            int Rs = 0;
            var tl = node.SelectNodes(GetXpath(ObjDef.ObjName, objKey, "ObjKey"));
            if (tl != null && tl.Count > 0)
            {
                var NEWMYDOC = new XmlDocument();
                NEWMYDOC.LoadXml(XmlSerializer(obj));
                // The new content is that field as the serializer wrote it for the passed object,
                // so it reads back as the same value; a field it leaves out (null now) is left empty.
                string field = NEWMYDOC.FirstChild.SelectSingleNode(key)?.InnerXml ?? "";
                foreach (XmlNode XnodeR in tl)
                {
                    // key names both the child element to change and the property that supplies
                    // its new text; only that one field is rewritten in each matching record.
                    // A field left out when stored (null then) is added to the record.
                    XmlNode n = XnodeR.SelectSingleNode(key) ?? XnodeR.AppendChild(mydoc.CreateElement(key));
                    n.InnerXml = field;
                    Rs += 1;
                }
                mydoc.Save(fn);
            }

            return Rs;
        }

        /// <summary>
        /// Removes only the first record whose ObjKey matches and returns 1; otherwise returns 0
        /// and leaves the file untouched.
        /// </summary>
        public int Delete<T>(T obj)
        {
            var ObjDef = new ObjectPara<T>(obj);
            string fn = MyDataBase.DATAPATH + "\\" + ObjDef.ObjName + ".xml";
            var mydoc = ReadFile(fn);
            var node = mydoc.SelectSingleNode(Myroot);
            string key = Conversions.ToString(ObjDef.GetKeyValue(ObjectKey));
            var subnode = node.SelectSingleNode(GetXpath(ObjDef.ObjName, key, "ObjKey"));
            if (subnode != null)
            {
                subnode.RemoveAll();
                node.RemoveChild(subnode);
                mydoc.Save(fn);
                return 1;
            }

            return 0;
        }
    }

    /// <summary>
    /// A reflection snapshot of an object's public properties: cols holds their names and values
    /// holds their text, with arrays joined by commas.
    /// </summary>
    public class ObjectPara<T>
    {
        /// <summary>
        /// The runtime type's name, or T's name when no object was given; it names the store file
        /// and each record element.
        /// </summary>
        public string ObjName;

        public string[] cols;

        /// <summary>
        /// Stays all null when the object is built without an instance.
        /// </summary>
        public string[] values;

        public PropertyInfo[] info;

        public Type objtype;
        public T obj;

        /// <summary>
        /// Writes each entry of the given values into the matching property of obj in the order of
        /// info, so values must line up with cols. string, int and float arrays are split on commas
        /// and parsed, other array types are left unchanged, and all other properties go through
        /// Convert.ChangeType.
        /// </summary>
        public T GetObject(string[] values)
        {
            int i = 0;
            while (i < info.Length)
            {
                if (objtype.GetProperty(cols[i]).PropertyType.IsArray)
                {
                    var t = objtype.GetProperty(cols[i]).PropertyType;
                    // For example, "1,2,3" on an int[] property gives {1, 2, 3}.
                    string[] valueSp = values[i].Split(',');
                    if (t == typeof(string[]))
                    {
                        info[i].SetValue(obj, valueSp, null);
                    }
                    else if (t == typeof(int[]))
                    {
                        var vI = new int[valueSp.Length];
                        for (int index = 0; index < vI.Length; index++)
                            vI[index] = int.Parse(valueSp[index]);
                        info[i].SetValue(obj, vI, null);
                    }
                    else if (t == typeof(float[]))
                    {
                        var vF = new float[valueSp.Length];
                        for (int index = 0; index < vF.Length; index++)
                            vF[index] = float.Parse(valueSp[index]);
                        info[i].SetValue(obj, vF, null);
                    }
                }
                else
                {
                    info[i].SetValue(obj, Convert.ChangeType(values[i], info[i].PropertyType), null);
                }

                i++;
            }

            return obj;
        }

        public ObjectPara()
        {
            AnalyzeObject();
        }

        public ObjectPara(T obj)
        {
            this.obj = obj;
            AnalyzeObject();
        }

        /// <summary>
        /// Uses the runtime type when an object is present, so a derived object passed as its base
        /// type gets the derived type's name, file and properties.
        /// </summary>
        public void AnalyzeObject()
        {
            if (obj != null)
                objtype = obj.GetType();
            else
            {
                objtype = typeof(T);
            }

            ObjName = objtype.Name;
            info = objtype.GetProperties();
            cols = new string[info.Length];
            values = new string[info.Length];
            for (int i = 0; i < info.Length; i++)
            {
                cols[i] = info[i].Name;
                string v = "";
                if (obj != null)
                {
                    if (objtype.GetProperty(cols[i]).PropertyType.IsArray)
                    {
                        if (objtype.GetProperty(cols[i]).GetValue(obj, null) != null)
                        {
                            var t = objtype.GetProperty(cols[i]).PropertyType;
                            if (t == typeof(string[]))
                            {
                                string[] so = objtype.GetProperty(cols[i]).GetValue(obj, null) as string[];
                                if (so != null)
                                {
                                    foreach (string s in so)
                                    {
                                        // Each element is followed by a comma that TrimEnd then
                                        // drops: for {a, b} v grows to "a,b," and ends as "a,b". A
                                        // null array leaves v empty.
                                        v = v + s + ",";
                                    }

                                    v = v.TrimEnd(',');
                                }
                            }
                            else if (t == typeof(int[]))
                            {
                                int[] so = objtype.GetProperty(cols[i]).GetValue(obj, null) as int[];
                                if (so != null)
                                {
                                    foreach (int s in so)
                                    {
                                        v = v + s + ",";
                                    }

                                    v = v.TrimEnd(',');
                                }
                            }
                            else if (t == typeof(float[]))
                            {
                                float[] so = objtype.GetProperty(cols[i]).GetValue(obj, null) as float[];
                                if (so != null)
                                {
                                    foreach (float s in so)
                                    {
                                        v = v + s + ",";
                                    }

                                    v = v.TrimEnd(',');
                                }
                            }
                        }
                    }
                    else
                    {
                        // Convert.ToString turns a null property value into an empty string.
                        v = Convert.ToString(objtype.GetProperty(cols[i]).GetValue(obj, null));
                    }

                    values[i] = v;
                }
            }
        }

        /// <summary>
        /// The property must exist on objtype and obj must be set; otherwise the call throws.
        /// </summary>
        public object GetKeyValue(string col)
        {
            return objtype.GetProperty(col).GetValue(obj, null);
        }
    }
}
