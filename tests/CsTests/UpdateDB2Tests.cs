/*
 * Converts an old-format XML database through updateDB2's Module1.Main and checks the result, then
 * checks that a second run changes nothing. The test writes the old database to a temporary file
 * and points a machine-wide pnw.ini at it. Afterwards it puts the previous ini back, or deletes
 * the ini if there was none. That ini is shared by every run on the machine, and TestSettings
 * turns off parallel tests.
 */
using System;
using System.Data;
using System.IO;
using Xunit;

public class UpdateDB2Tests
{
    // A database of the old format: string-typed booleans, no Stays table, none of the new columns.
    const string OldDb = @"<?xml version=""1.0"" standalone=""yes""?>
<pnwdata>
  <xs:schema id=""pnwdata"" xmlns="""" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msdata=""urn:schemas-microsoft-com:xml-msdata"">
    <xs:element name=""pnwdata"" msdata:IsDataSet=""true"">
      <xs:complexType>
        <xs:choice minOccurs=""0"" maxOccurs=""unbounded"">
          <xs:element name=""Poles""><xs:complexType><xs:sequence>
            <xs:element name=""code"" type=""xs:string"" minOccurs=""0"" />
          </xs:sequence></xs:complexType></xs:element>
          <xs:element name=""Structures1""><xs:complexType><xs:sequence>
            <xs:element name=""code"" type=""xs:string"" minOccurs=""0"" />
            <xs:element name=""geometry"" type=""xs:string"" minOccurs=""0"" />
          </xs:sequence></xs:complexType></xs:element>
          <xs:element name=""info""><xs:complexType><xs:sequence>
            <xs:element name=""lastsaved"" type=""xs:string"" minOccurs=""0"" />
          </xs:sequence></xs:complexType></xs:element>
        </xs:choice>
      </xs:complexType>
    </xs:element>
  </xs:schema>
  <Poles><code>S1</code></Poles>
  <Structures1><code>P12</code><geometry>True</geometry></Structures1>
  <info><lastsaved>2019</lastsaved></info>
</pnwdata>";

    [Fact]
    public void OldDatabaseIsConverted()
    {
        // The folder may not exist on a fresh machine, so it is created before the ini is written.
        string dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SylaVia", "polesnwires");
        Directory.CreateDirectory(dir);
        string ini = Path.Combine(dir, "pnw.ini");
        // A null here means there was no ini before the test, so the cleanup deletes the file
        // instead of rewriting it.
        string saved = File.Exists(ini) ? File.ReadAllText(ini) : null;
        string db = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
        try
        {
            File.WriteAllText(db, OldDb);
            // The whole ini is replaced with a JSON object whose misc.database entry names the
            // temporary file.
            File.WriteAllText(ini, "{\"misc\":{\"database\":\"" + db + "\"}}");
            updateDB2.Module1.Main();

            var ds = new DataSet();
            ds.ReadXml(db);
            Assert.True(ds.Tables["Stays"].Columns.Contains("wire"));
            Assert.True(ds.Tables["Stays"].Columns.Contains("code"));
            // The old schema has no modelast or strgroup column, so these checks show the columns
            // were added with their types.
            Assert.Equal(typeof(float), ds.Tables["Poles"].Columns["modelast"].DataType);
            Assert.Equal(typeof(short), ds.Tables["Structures1"].Columns["strgroup"].DataType);
            Assert.Equal(typeof(bool), ds.Tables["Structures1"].Columns["geometry"].DataType);
            // The old string "True" must come back as a real boolean, so the existing row was
            // converted, not just its column.
            Assert.Equal(true, ds.Tables["Structures1"].Rows[0]["geometry"]);
            Assert.Equal("S1", ds.Tables["Poles"].Rows[0]["code"]);

            // A second run finds the Stays table there and leaves the database as it is.
            string once = File.ReadAllText(db);
            updateDB2.Module1.Main();
            Assert.Equal(once, File.ReadAllText(db));
        }
        finally
        {
            // Runs even when an assertion fails, so a failed test leaves no temporary ini behind.
            if (saved == null) File.Delete(ini); else File.WriteAllText(ini, saved);
            File.Delete(db);
        }
    }
}
