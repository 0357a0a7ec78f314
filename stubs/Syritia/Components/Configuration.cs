// Stand-in for the host framework "Syritia" (not in the repo): the configuration service over an XML file.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace Syritia.Components
{
	public interface ISyritiaConfigurationService
	{
		object ReadConfiguration(string name);
		void WriteConfiguration(string name, object configuration);
		/// <summary>Drops the user's copy of the section: the program's configuration is read again.</summary>
		void ResetUserSection(string name);
	}

	/// <summary>Base of the configuration classes kept by the configuration service.</summary>
	public class SyritiaComponentConfiguration { }

	public class SyritiaComponentConfigurationListItem { }

	[AttributeUsage(AttributeTargets.Class)]
	public class SyritiaComponentConfigurationAttribute : Attribute
	{
		public SyritiaComponentConfigurationAttribute(string name, Type configurationType) { Name = name; ConfigurationType = configurationType; }
		public string Name { get; private set; }
		public Type ConfigurationType { get; private set; }
	}

	/// <summary>Section "Syritia.Components": the components that the framework creates at start.</summary>
	[XmlRoot("Components")]
	public class ComponentsConfiguration : SyritiaComponentConfiguration
	{
		[XmlElement("Component")]
		public string[] Components;
	}

	/// <summary>
	/// Reads named sections, each an XmlSerializer document of the type its Type attribute names, from the
	/// program's configuration file; written sections go to the user's copy, which is read first.
	/// </summary>
	public class XmlConfigurationService : ISyritiaConfigurationService
	{
		private readonly string programFile;
		private readonly string userFile;

		public XmlConfigurationService(string programFile)
		{
			this.programFile = programFile;
			userFile = Path.Combine(
				Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
				Path.GetFileNameWithoutExtension(programFile), Path.GetFileName(programFile));
		}

		public object ReadConfiguration(string name)
		{
			return Read(userFile, name) ?? Read(programFile, name);
		}

		public void WriteConfiguration(string name, object configuration)
		{
			var doc = Load(userFile) ?? new XmlDocument();
			if (doc.DocumentElement == null) doc.AppendChild(doc.CreateElement("Configuration"));
			XmlElement section = Find(doc, name);
			if (section == null)
			{
				section = doc.CreateElement("Section");
				section.SetAttribute("Name", name);
				doc.DocumentElement.AppendChild(section);
			}
			section.RemoveAll();
			section.SetAttribute("Name", name);
			Type type = configuration.GetType();
			section.SetAttribute("Type", type.FullName + ", " + type.Assembly.GetName().Name);
			var text = new StringWriter();
			new XmlSerializer(type).Serialize(text, configuration);
			var inner = new XmlDocument();
			inner.LoadXml(text.ToString());
			section.AppendChild(doc.ImportNode(inner.DocumentElement, true));
			Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(userFile)));
			doc.Save(userFile);
		}

		public void ResetUserSection(string name)
		{
			XmlDocument doc = Load(userFile);
			XmlElement section = Find(doc, name);
			if (section == null) return;
			section.ParentNode.RemoveChild(section);
			doc.Save(userFile);
		}

		private static object Read(string file, string name)
		{
			XmlElement section = Find(Load(file), name);
			// The section's document is its first element; comments may stand before it.
			XmlNode document = section == null ? null : section.SelectSingleNode("*");
			if (document == null) return null;
			var serializer = new XmlSerializer(Type.GetType(section.GetAttribute("Type"), true));
			return serializer.Deserialize(new XmlNodeReader(document));
		}

		private static XmlDocument Load(string file)
		{
			if (!File.Exists(file)) return null;
			var doc = new XmlDocument();
			doc.Load(file);
			return doc;
		}

		private static XmlElement Find(XmlDocument doc, string name)
		{
			if (doc == null || doc.DocumentElement == null) return null;
			foreach (XmlElement e in doc.DocumentElement.GetElementsByTagName("Section"))
				if (e.GetAttribute("Name") == name) return e;
			return null;
		}
	}
}
