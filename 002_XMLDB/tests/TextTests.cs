/*
 * Tests the text conversions behind the store. The XML serializer gives a root named after the
 * type with no namespace declaration and reads the same text back. ObjectPara turns an object's
 * properties into matching column and value string arrays in declaration order, and GetObject
 * parses such values back into a new object.
 */
using Model;
using Xunit;

namespace XMLDB.Tests
{
    public class TextTests
    {
        /// <summary>
        /// Covers a string, an int and three array types, so each conversion path is exercised.
        /// </summary>
        public class Sample
        {
            public string Name { get; set; }
            public int Count { get; set; }
            public string[] Tags { get; set; }
            public int[] Rows { get; set; }
            public float[] Temps { get; set; }
        }

        [Fact]
        public void XmlSerializerRoundTrips()
        {
            var xml = XmlDataBase.XmlSerializer(new Oven { Name = "O1", Speed = 70 });
            Assert.StartsWith("<Oven>", xml);
            Assert.DoesNotContain("xmlns", xml);
            var o = XmlDataBase.XmlDeserialize<Oven>(xml);
            Assert.Equal("O1", o.Name);
            Assert.Equal(70, o.Speed);
        }

        [Fact]
        public void ObjectParaRoundTripsPropertyTexts()
        {
            var s = new Sample { Name = "a", Count = 3, Tags = new[] { "x", "y" }, Rows = new[] { 1, 2 }, Temps = new[] { 1.5f, 2f } };
            var p = new ObjectPara<Sample>(s);
            Assert.Equal(new[] { "Name", "Count", "Tags", "Rows", "Temps" }, p.cols);
            // Array elements are joined with commas, and the float 2 is written as "2", not "2.0".
            Assert.Equal(new[] { "a", "3", "x,y", "1,2", "1.5,2" }, p.values);
            Assert.Equal(3, p.GetKeyValue("Count"));

            // Values from one object are parsed onto a blank one, splitting the array texts on
            // commas.
            var back = new ObjectPara<Sample>(new Sample()).GetObject(p.values);
            Assert.Equal("a", back.Name);
            Assert.Equal(3, back.Count);
            Assert.Equal(new[] { "x", "y" }, back.Tags);
            Assert.Equal(new[] { 1, 2 }, back.Rows);
            Assert.Equal(new[] { 1.5f, 2f }, back.Temps);
        }
    }
}
