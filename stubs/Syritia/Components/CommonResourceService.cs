// Stand-in for the host framework "Syritia" (not in the repo): the common resource service. A resource is named
// "name@Resource.Base.Name"; the base name is looked up among the program's loaded assemblies.
using System;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Resources;

namespace Syritia.Components
{
	public class CommonResourceService : ICommonResourceService2
	{
		public string GetString(string id, CultureInfo culture)
		{
			return Find(id, culture) as string;
		}

		public string GetString(string id, string defaultValue)
		{
			return GetString(id, CultureInfo.CurrentUICulture) ?? defaultValue;
		}

		public Icon GetIcon(string id)
		{
			return Find(id) as Icon;
		}

		public Image GetImage(string id)
		{
			return Find(id) as Image;
		}

		/// <summary>The resource named "name@Resource.Base.Name", else null.</summary>
		public static object Find(string id, CultureInfo culture = null)
		{
			int at = id == null ? -1 : id.IndexOf('@');
			if (at < 0) return null;
			string baseName = id.Substring(at + 1).Trim();
			foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
			{
				if (assembly.IsDynamic || Array.IndexOf(assembly.GetManifestResourceNames(), baseName + ".resources") < 0) continue;
				return new ResourceManager(baseName, assembly).GetObject(id.Substring(0, at), culture);
			}
			return null;
		}
	}
}
