/*
 * Reads and writes string settings stored as add elements with key and value attributes under
 * configuration/appSettings in an XML file. Both public methods first create a skeleton file when
 * the path is missing, then load the document with retries and use FindSetting to locate the
 * matching entry. Reading returns that entry's value; saving updates it or inserts a new one, then
 * writes the whole document back.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ValneRio;
using System;
using System.IO;
using System.Windows.Forms;
using System.Xml;

namespace ValneRio.MileLio
{
	[StandardModule]
	public sealed class Functions
	{
		/// <summary>
		/// Writes a skeleton with an empty appSettings section only when no file exists, so
		/// existing content is never overwritten.
		/// </summary>
		private static void CreateConfigFile(string ConfigurationFile)
		{
			if (!File.Exists(ConfigurationFile))
			{
				var sw = new StreamWriter(File.Open(ConfigurationFile, FileMode.Create));
				sw.WriteLine("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
				sw.WriteLine("<configuration>");
				sw.WriteLine("  <appSettings>");
				sw.WriteLine("    <!--   User application and configured property settings go here.-->");
				sw.WriteLine("    <!--   Example: <add key=\"settingName\" value=\"settingValue\"/> -->");
				sw.WriteLine("  </appSettings>");
				sw.WriteLine("</configuration>");
				sw.Close();
			}
		}

		/// <summary>
		/// Returns the first add element whose key attribute equals key exactly, compared
		/// case-sensitively; later duplicates are ignored, and null means no match.
		/// </summary>
		private static XmlElement FindSetting(XmlDocument xmlDoc, string key)
		{
			XmlNodeList nodes = xmlDoc.DocumentElement.SelectNodes("/configuration/appSettings/add");
			if (nodes == null)
			{
				return null;
			}
			foreach (XmlNode candidate in nodes)
			{
				var element = candidate as XmlElement;
				if (element != null && element.HasAttribute("key") && element.GetAttribute("key") == key)
				{
					return element;
				}
			}
			return null;
		}

		public static string GetConfigFileSetting(string ConfigurationFile, string key)
		{
			var xmlDoc = new XmlDocument();
			if (!File.Exists(ConfigurationFile))
			{
				CreateConfigFile(ConfigurationFile);
			}
			// Up to 10 load attempts, 100 ms apart, so a busy file waits about one second at most;
			// if every attempt fails the last load error is raised.
			Exception loadError = null;
			int i = 1;
			do
			{
				try
				{
					xmlDoc.Load(ConfigurationFile);
					break;
				}
				catch (Exception ex)
				{
					loadError = ex;
					//sleep 100 milliseconds
					System.Threading.Thread.Sleep(100);
				}
				i++;
			}
			while (i <= 10);
			// DocumentElement is still null only when no load attempt succeeded, so this is the
			// failure test, with the last load error attached.
			if (xmlDoc.DocumentElement == null)
			{
				throw new Exception("Could not read value", loadError);
			}
			XmlNode node = FindSetting(xmlDoc, key);
			if (node != null)
			{
				return node.Attributes.GetNamedItem("value").Value;
			}
			else
			{
				// Null means the key is absent, which callers can tell apart from an empty value.
				return null;
			}
		}

		public static void SaveConfigFileSetting(string ConfigurationFile, string key, string value)
		{
			var xmlDoc = new XmlDocument();
			XmlElement elem;
			if (!File.Exists(ConfigurationFile))
			{
				CreateConfigFile(ConfigurationFile);
			}
			Exception loadError = null;
			int i = 1;
			do
			{
				try
				{
					xmlDoc.Load(ConfigurationFile);
					break;
				}
				catch (Exception ex)
				{
					loadError = ex;
					//sleep 100 milliseconds
					System.Threading.Thread.Sleep(100);
				}
				i++;
			}
			while (i <= 10);
			if (xmlDoc.DocumentElement == null)
			{
				throw new Exception("Could not set value", loadError);
			}
			// An existing entry is changed in place; otherwise a new add element is appended at
			// the end of appSettings.
			elem = FindSetting(xmlDoc, key);
			if (elem != null)
			{
				elem.Attributes.GetNamedItem("value").Value = value;
			}
			else
			{
				elem = xmlDoc.CreateElement("add");
				elem.SetAttribute("key", key);
				elem.SetAttribute("value", value);
				XmlNode node = xmlDoc.DocumentElement.SelectSingleNode("/configuration/appSettings");
				if (node != null)
				{
					node.AppendChild(elem);
				}
				else
				{
					// With a configuration root but no appSettings, the section is created first;
					// under any other root the lookup yields null and the resulting error is
					// wrapped.
					try
					{
						node = xmlDoc.DocumentElement.SelectSingleNode("/configuration");
						node.AppendChild(xmlDoc.CreateElement("appSettings"));
						node = xmlDoc.DocumentElement.SelectSingleNode("/configuration/appSettings");
						node.AppendChild(elem);
					}
					catch (Exception exp)
					{
						throw new Exception("Could not set value", exp);
					}
				}
			}
			// Saving reuses the same ten-attempt, 100 ms retry pattern as loading.
			i = 1;
			do
			{
				try
				{
					xmlDoc.Save(ConfigurationFile);
					break;
				}
				catch (Exception)
				{
					//sleep 100 milliseconds
					System.Threading.Thread.Sleep(100);
				}
				i++;
			}
			while (i <= 10);
		}
	}
}
