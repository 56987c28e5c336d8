/*
 * Upgrades an XML-backed database file in place. Main reads the options file to find the database
 * path, then runs four passes over the file in a fixed order. Three passes edit the raw text: they
 * retype schema elements, normalise boolean spellings, insert a Stays table definition and apply
 * resource-supplied replacements. The last pass loads the file into a DataSet, adds any missing
 * columns and rewrites the file with an inline schema. Each pass reads and writes the file at
 * dbpath on its own, so it sees the previous pass's output.
 */
using System;
using System.Data;
using System.IO;
using System.Reflection;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using updateDB2.My.Resources;

namespace updateDB2
{
	static class Module1
	{
		/// <summary>
		/// path where DB is stored on local machine
		/// </summary>
		static string dbpath;

		[STAThread]
		public static void Main()
		{
			// OptsPAth must be set before LoadOpts, which reads pnw.ini from this folder, and
			// before Getdatabasepath, which uses it as the base for a bare file name.
			modOptions.OptsPAth = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\SylaVia\polesnwires";
			modOptions.LoadOpts();

			Getdatabasepath();

			// Order matters: the text passes run before the DataSet load, so the Stays schema
			// exists and boolean values are lowercase when AddFieldsToExistingTable reads the
			// file; without the Stays definition, Tables["Stays"] would be null and that pass
			// would fail.
			DecimalAndBooolean();

			NewStayTable();
			BooleanDefaultToFalse();
			AddFieldsToExistingTable();
		}

		static void AddFieldsToExistingTable()
		{
			try
			{
				DataSet ds0 = new DataSet();
				// The reader is closed before saving because SaveTablestoXML rewrites the same
				// file.
				XmlReader xmlS = XmlReader.Create(dbpath, new XmlReaderSettings());
				ds0.ReadXml(xmlS);
				xmlS.Close();

				DataTable dtb = ds0.Tables["Stays"];
				DataColumn dcol;
				// Each column is added only when absent, so a second run leaves the table
				// unchanged; existing rows take the column's default value.
				if(!dtb.Columns.Contains("wire") )
				{
					dcol = new DataColumn();
					dcol.ColumnName = "wire";
					dcol.DataType = typeof(System.String);
					dcol.DefaultValue = "";
					dtb.Columns.Add( dcol );
				}
				dtb = null;


				dtb = ds0.Tables["Poles"];
				if(!dtb.Columns.Contains("modelast") )
				{
					dcol = new DataColumn();
					dcol.ColumnName = "modelast";
					dcol.DataType = typeof(System.Single);
					dcol.DefaultValue = 0;
					dtb.Columns.Add( dcol );
				}
				dtb = null;


				dtb = ds0.Tables["Structures1"];
				if(!dtb.Columns.Contains("strgroup") )
				{
					dcol = new DataColumn();
					dcol.ColumnName = "strgroup";
					dcol.DataType = typeof(System.Int16);
					dcol.DefaultValue = 0;
					dtb.Columns.Add( dcol );
				}
				dtb = null;

				SaveTablestoXML( ds0 );
			}
			catch(Exception ex)
			{
				// Any failure, including a missing Stays, Poles or Structures1 table, skips the
				// save and only shows the message.
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.OkOnly);
				ProjectData.ClearProjectError();
			}
		}

		static void BooleanDefaultToFalse()
		{
			// Errors here are swallowed with no message, so a failed read leaves the file
			// untouched without notice.
			try
			{
				// replace for pair 1
				string s2 = ReadInXMLasString();
				// Plain, case-sensitive replacement across the whole file text; each pair's first
				// string is swapped for its second wherever it occurs.
				s2 = s2.Replace( My.Resources.Resources.pair1a, My.Resources.Resources.pair1b );

				// replace for pair 2
				s2 = s2.Replace( My.Resources.Resources.pair2a, My.Resources.Resources.pair2b );

				// replace for pair 3
				s2 = s2.Replace( My.Resources.Resources.pair3a,My.Resources.Resources.pair3b );

				WriteOutXMLasString(s2);
			}
			catch(Exception ex)
			{
			}
		}

		/// <summary>
		/// generic write to dbpath file
		/// </summary>
		static void WriteOutXMLasString(string s2)
		{
			// Overwrites the whole file rather than appending.
			StreamWriter fil = new StreamWriter(dbpath);
			fil.Write(s2);
			fil.Close();
		}

		/// <summary>
		/// generic readall from dbpath
		/// </summary>
		static string ReadInXMLasString()
		{
			StreamReader fil = new StreamReader(dbpath);
			string s1 = fil.ReadToEnd();
			fil.Close();
			return s1;
		}


		static void Getdatabasepath()
		{
			// On any error dbpath stays unset, and every later pass then fails inside its own
			// catch.
			try
			{
				string path2 = Conversions.ToString(modOptions.GetPnWOpt("misc","database","") );
				// A value with no directory part, such as db.xml, is taken relative to the options
				// folder, giving OptsPAth\db.xml; a value with a directory is used as given.
				if(Path.GetDirectoryName(path2).Length == 0)
					path2 = modOptions.OptsPAth + "\\" + path2;
				dbpath = path2;
			}
			catch(Exception ex)
			{

			}
		}

		static void NewStayTable()
		{
			try
			{
				var fil = new StreamReader( dbpath );
				string s1 = fil.ReadToEnd();
				fil.Close();

				// The Stays definition is inserted only when absent, just before the info
				// element's schema declaration; if that marker text isn't found, Replace changes
				// nothing but the file is still rewritten.
				if (!s1.Contains("<xs:element name=\"Stays"))
				{
					s1 = s1.Replace("<xs:element name=\"info\">", My.Resources.Resources.StaysTable+"\r\n" + "<xs:element name = \"info\">");
					var w1 = new StreamWriter( dbpath );
					w1.Write(s1);
					w1.Close();
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod().Name);
				ProjectData.ClearProjectError();
			}
		}

		static void DecimalAndBooolean()
		{
			try
			{
				StreamReader fil = new StreamReader(dbpath);
				string s1 = fil.ReadToEnd();
				fil.Close();

				// Retypes six schema elements from string to boolean; the DataSet then parses
				// their values as xs:boolean, which accepts lowercase true and false but not True
				// or TRUE, hence the value rewrites below.
				s1 = s1.Replace("xs:element name=\"Favourite\" type=\"xs:string\"","xs:element name='Favourite' type='xs:boolean'");
				s1 = s1.Replace("xs:element name=\"stayWire\" type=\"xs:string\"","xs:element name='stayWire' type='xs:boolean'");
				s1 = s1.Replace("xs:element name=\"bundled\" type=\"xs:string\"","xs:element name='bundled' type='xs:boolean'");
				s1 = s1.Replace("xs:element name=\"suspenInsu\" type=\"xs:string\"","xs:element name='suspenInsu' type='xs:boolean'");
				s1 = s1.Replace("xs:element name=\"geometry\" type=\"xs:string\"","xs:element name='geometry' type='xs:boolean'");
				s1 = s1.Replace("xs:element name=\"strain\" type=\"xs:string\"","xs:element name='strain' type='xs:boolean'");
				// These apply to every element's text, not only the six boolean fields.
				s1 = s1.Replace(">True<",">true<");
				s1 = s1.Replace(">False<",">false<");
				s1 = s1.Replace(">TRUE<",">true<");
				s1 = s1.Replace(">FALSE<",">false<");
				StreamWriter fil1 = new StreamWriter(dbpath);
				fil1.Write(s1);
				fil1.Close();
			}
			catch(Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Information, MethodInfo.GetCurrentMethod().Name);
				ProjectData.ClearProjectError();
			}
		}

		static void SaveTablestoXML(DataSet ds0)
		{
			try
			{
				// make a backup of the database
				var tempname = Path.GetTempFileName() + ".xml";
				// The copy runs first, so if it fails the database is not overwritten; the backup
				// stays in the temp folder.
				File.Copy(dbpath,tempname);

				// WriteSchema embeds the schema, so the added columns keep their types when the
				// file is read again.
				ds0.WriteXml( dbpath, XmlWriteMode.WriteSchema );
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox("Error in DB save\r\n" + ex.Message, MsgBoxStyle.Information, "DB");
				ProjectData.ClearProjectError();
			}
		}
	}
}
