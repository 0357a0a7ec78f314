// Stand-in for the host framework "Syritia" (not in the repo): the object store's model view of the objects in a
// solution (projects, catalogs, folders), the solution types and the file types.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;

namespace Syritia.ObjectStore.Model
{
	public interface IObject : INotifyPropertyChanged
	{
		IComposite Parent { get; }
		IRoot Root { get; }
		void Remove();
	}

	public interface IComposite : IObject
	{
		IList<IObject> Children { get; }
	}

	public interface IRoot : IComposite
	{
		bool IsReadOnly { get; }
	}

	public interface IFolder : IComposite
	{
		string DisplayName { get; set; }
		IFolder AddFolder();
	}

	public interface IProject : IRoot { }

	public interface ICatalog : IRoot, IFolder
	{
		string Name { get; }
	}

	public interface ICatalogFolder : IFolder { }

	/// <summary>A property shown as a node; only its type (for its image) is used.</summary>
	public interface IProperty { }

	/// <summary>
	/// The kind of a solution. The names of several generations stand for the same kind: a project solution is Project,
	/// Solution, General and SyritiaXml; a catalog is Catalog and Repository; a lexicon is Lexicon and Thesaurus; a
	/// clipboard workspace is Clipboard and Sql.
	/// </summary>
	public enum SolutionType
	{
		Project = 0, Solution = Project, General = Project, SyritiaXml = Project,
		Catalog = 1, Repository = Catalog,
		Inventory = 2,
		Clipboard = 3, Sql = Clipboard,
		Lexicon = 4, Thesaurus = Lexicon
	}

	public class SolutionVersionException : Exception
	{
		public SolutionVersionException(string solutionName, Version solutionVersion, Version platformVersion)
			: base(string.Format("{0} was written by version {1}; this is version {2}.", solutionName, solutionVersion, platformVersion))
		{
			SolutionName = solutionName;
			SolutionVersion = solutionVersion;
			PlatformVersion = platformVersion;
		}

		public string SolutionName { get; private set; }
		public Version SolutionVersion { get; private set; }
		public Version PlatformVersion { get; private set; }
	}

	/// <summary>The file extensions of solutions, catalogs and lexicons, and the file dialog filters.</summary>
	public static class FileTypes
	{
		public const string Project = ".xprj";
		public const string Catalog = ".xcat";
		public const string Lexicon = ".xlex";
		public const string DeployedProject = ".dprj";
		public const string DeployedCatalog = ".dcat";
		public const string FilterProject = "Solutions (*" + Project + ")|*" + Project;
		public const string FilterCatalog = "Catalogs (*" + Catalog + ")|*" + Catalog;
		public const string FilterLexicon = "Lexicons (*" + Lexicon + ")|*" + Lexicon;
		private const string All = "|All files (*.*)|*.*";
		public const string FilterAllTypesProject = "Solutions (*" + Project + ";*" + DeployedProject + ")|*" + Project + ";*" + DeployedProject + All;
		public const string FilterAllTypesCatalog = "Catalogs (*" + Catalog + ";*" + DeployedCatalog + ")|*" + Catalog + ";*" + DeployedCatalog + All;
		public const string FilterAllTypesLexicon = FilterLexicon + All;

		public static bool IsValidFile(string file)
		{
			return IsValidProjectFile(file) || IsValidCatalogFile(file) || IsValidLexiconFile(file);
		}

		public static bool IsValidProjectFile(string file)
		{
			return HasExtension(file, Project, DeployedProject);
		}

		public static bool IsValidCatalogFile(string file)
		{
			return HasExtension(file, Catalog, DeployedCatalog);
		}

		public static bool IsValidLexiconFile(string file)
		{
			return HasExtension(file, Lexicon);
		}

		private static bool HasExtension(string file, params string[] extensions)
		{
			if (string.IsNullOrEmpty(file)) return false;
			string extension = Path.GetExtension(file);
			return Array.Exists(extensions, e => string.Equals(e, extension, StringComparison.OrdinalIgnoreCase));
		}
	}
}
