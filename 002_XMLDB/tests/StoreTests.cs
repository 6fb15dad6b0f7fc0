/*
 * xUnit tests that aim the static MyDataBase at a new temporary folder for each test, store Tech
 * and Oven records, and then check them through the store's own queries or by loading the XML file
 * directly. Records land in one file per type, such as Tech.xml, under a MyData root. The
 * constructor must assign DATAPATH before any store call, and Dispose removes the folder with all
 * its files.
 */
using System;
using System.IO;
using System.Xml;
using Model;
using Xunit;

namespace XMLDB.Tests
{
    public class StoreTests : IDisposable
    {
        /// <summary>
        /// A new GUID folder for each test instance means no test sees records written by another.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());

        public StoreTests()
        {
            // Assigning the path is expected to create the folder, which
            // SettingDataPathCreatesFolder checks.
            MyDataBase.DATAPATH = dir;
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        private static Tech NewTech(string name)
        {
            var t = new Tech { Name = name, Tinning = 1.5m, MaxPWI = 80 };
            t.Items.Add(new TechItem { StyleEx = TechStyleEx.Wave波峰区, Temp = 250 });
            return t;
        }

        [Fact]
        public void SettingDataPathCreatesFolder()
        {
            Assert.True(Directory.Exists(dir));
        }

        [Fact]
        public void InsertWritesRecordOnceByObjKey()
        {
            var t = NewTech("T1");
            Assert.Equal(1, MyDataBase.Insert(t));
            Assert.Equal(0, MyDataBase.Insert(t));
            // The variable is typed as the base class, yet the record still goes to Tech.xml, so
            // the file is picked by the runtime type.
            ModelBase derived = NewTech("T2");
            Assert.Equal(1, MyDataBase.Insert(derived));
            var doc = new XmlDocument();
            doc.Load(Path.Combine(dir, "Tech.xml"));
            // Expects two records: T1 written once, since the second insert returned 0, plus T2.
            Assert.Equal(2, doc.SelectNodes("/MyData/Tech").Count);
            Assert.Equal(t.ObjKey, doc.SelectSingleNode("/MyData/Tech/ObjKey").InnerText);
        }

        [Fact]
        public void SelectFindsRecords()
        {
            // A name with both quote kinds checks that a lookup by field value still matches it.
            var quoted = NewTech("it's \"x\"");
            MyDataBase.Insert(NewTech("T1"));
            MyDataBase.Insert(quoted);
            // A lookup by a single string matches on Name here.
            var t = MyDataBase.Select<Tech>("T1");
            Assert.Equal(250m, t.GetItem(TechStyleEx.Wave波峰区).Temp);
            Assert.Equal(80m, t.MaxPWI);
            Assert.Null(MyDataBase.Select<Tech>("none"));
            Assert.Equal(quoted.ObjKey, Assert.Single(MyDataBase.Select<Tech>("Name", quoted.Name)).ObjKey);
            Assert.Equal(2, MyDataBase.SelectAll<Tech>().Count);
        }

        [Fact]
        public void UpdateRewritesRecordOrOneField()
        {
            var t = NewTech("T1");
            MyDataBase.Insert(t);
            t.Tinning = 2;
            t.MaxPWI = 90;
            Assert.Equal(1, MyDataBase.Update(t, "Tinning"));
            var r = MyDataBase.Select<Tech>("T1");
            Assert.Equal(2m, r.Tinning);
            // Only the named field is written: MaxPWI stays 80 although the object now holds 90.
            Assert.Equal(80m, r.MaxPWI);

            Assert.Equal(1, MyDataBase.Update(t));
            Assert.Equal(90m, MyDataBase.Select<Tech>("T1").MaxPWI);

            // The Oven is stored without a name, so the later Select by "O1" only works if the
            // Name update took effect.
            var o = new Oven();
            MyDataBase.Insert(o);
            o.Name = "O1";
            o.HaveBottomZone = true;
            Assert.Equal(1, MyDataBase.Update(o, "Name"));
            Assert.Equal(1, MyDataBase.Update(o, "HaveBottomZone"));
            Assert.True(MyDataBase.Select<Oven>("O1").HaveBottomZone);
            o.Name = null;
            Assert.Equal(1, MyDataBase.Update(o, "Name"));
        }

        [Fact]
        public void DeleteRemovesStoredRecordOnly()
        {
            var t = NewTech("T1");
            MyDataBase.Insert(t);
            // A different object with the same Name deletes nothing, so Delete matches the stored
            // key, not the name.
            Assert.Equal(0, MyDataBase.Delete(NewTech("T1")));
            Assert.Equal(1, MyDataBase.Delete(t));
            Assert.Empty(MyDataBase.SelectAll<Tech>());
        }

        [Fact]
        public void CreateDataWritesEmptyStore()
        {
            string fn = Path.Combine(dir, "Empty.xml");
            new XmlDataBase(dir).CreateData(fn);
            var doc = new XmlDocument();
            doc.Load(fn);
            Assert.Equal("MyData", doc.DocumentElement.Name);
            // CreateData writes just an empty MyData root with no records.
            Assert.False(doc.DocumentElement.HasChildNodes);
        }
    }
}
