/*
 * Loads program options from the JSON file pnw.ini into a flat in-memory table keyed as
 * section_key, and answers lookups from it with a caller-supplied default. LoadOpts must run after
 * OptsPAth is set; GetPnWOpt reads only what was loaded.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Linq;

namespace updateDB2
{
	static class modOptions
	{
		/// <summary>
		/// Holds every option value as a string, keyed by section and key joined with an
		/// underscore.
		/// </summary>
		public static Collection cOptions = new Collection();



		internal static string OptsPAth;

		public static object GetPnWOpt(string sect, string key, string Def)
		{
			object result;
			try
			{
				// A missing key, or an empty table after a failed load, yields Def.
				if (modOptions.cOptions.Contains(sect + "_" + key) == true)
				{
					result = modOptions.cOptions[sect + "_" + key];
				}
				else
				{
					result = Def;
				}
			}
			catch (Exception ex)
			{

				result = Def;
			}
			return result;
		}

		public static void LoadOpts()
		{
			try
			{
				// Clearing first lets a reload replace keys rather than duplicate them, since
				// Collection.Add throws on an existing key.
				cOptions.Clear();
				#region new JSON code
				string strPath = OptsPAth + @"\pnw.ini";
				var fil = new System.IO.StreamReader(strPath);
				string allFil = fil.ReadToEnd();
				fil.Close();
				var serializer = new System.Web.Script.Serialization.JavaScriptSerializer();
				// Expects two levels: for example {"misc":{"database":"db.xml"}} becomes key
				// misc_database with value db.xml. A top-level value that is not an object makes
				// the cast throw, and options added before the failure stay loaded.
				var J1 = (Dictionary<string, object>) serializer.DeserializeObject(allFil);
				for(Int16 i = 0 ; i <= (J1.Keys.Count - 1) ; i += 1)// first layer of JSON Dictionary keys
				{
					string key1 = J1.Keys.ElementAtOrDefault(i);
					var J2 = (Dictionary<string, object>) J1[key1];
					for(Int16 j = 0 ; j <= (J2.Keys.Count - 1) ; j += 1) // second layer of JSON Dicionary keys and values
					{
						string key2 = J2.Keys.ElementAtOrDefault(j);
						string val2 = Conversions.ToString(J2[key2]);
						cOptions.Add(  Item: val2, Key: key1 + "_" + key2 );
					}
				}
				#endregion
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox(ex.Message, MsgBoxStyle.Information, "Load options");
				ProjectData.ClearProjectError();
			}
		}
	}
}
