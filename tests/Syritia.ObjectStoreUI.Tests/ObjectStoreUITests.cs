using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using Syritia.Components;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.ObjectStore.Model;
using Syritia.ObjectStoreUI;
using Syritia.ObjectStoreUI.StructureProvider;
using Syritia.ObjectStoreUI.Views;
using Syritia.UIFramework;
using Xunit;

// Part 001 as the program joins it: the host framework started over a test configuration with the object store and
// 001's component, its commands run by name through the command manager, its views created as control bars.
public class ObjectStoreUITests : IDisposable
{
	private class Messages : IMessageHandler
	{
		public readonly List<string> Errors = new List<string>(), Information = new List<string>();
		public void WriteError(string message) { Errors.Add(message); }
		public void WriteError(string message, Exception exception) { Errors.Add(message); }
		public void WriteInformation(string message) { Information.Add(message); }
	}

	/// <summary>The upgrader the test configuration names: it makes a solution file of this version.</summary>
	public class Upgrader : IUpgrader
	{
		public void Upgrade(IObjectStore objectStore, Version solutionVersion, string file, string server)
		{
			XDocument document = XDocument.Load(file);
			document.Root.SetAttributeValue("Version", "1.0");
			document.Save(file);
		}
	}

	private class Site : ISite
	{
		private readonly IServiceProvider services;
		public Site(IServiceProvider services) { this.services = services; }
		public IComponent Component { get { return null; } }
		public IContainer Container { get { return null; } }
		public bool DesignMode { get { return false; } }
		public string Name { get; set; }
		public object GetService(Type serviceType) { return services.GetService(serviceType); }
	}

	private static readonly string UserConfiguration = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Test.Configuration");
	private readonly string folder = Path.Combine(Path.GetTempPath(), "ObjectStoreUITests" + Guid.NewGuid().ToString("N"));
	private readonly Messages messages = new Messages();
	private SyritiaComponentFramework framework;
	private IUIFramework ui;
	private IObjectStoreUI service;

	public ObjectStoreUITests()
	{
		Directory.CreateDirectory(folder);
		if (Directory.Exists(UserConfiguration)) Directory.Delete(UserConfiguration, true);
	}

	public void Dispose()
	{
		if (ui != null) ui.MainForm.Dispose();
		Directory.Delete(folder, true);
		if (Directory.Exists(UserConfiguration)) Directory.Delete(UserConfiguration, true);
	}

	private void Start()
	{
		if (ui != null) ui.MainForm.Dispose();
		framework = new SyritiaComponentFramework("Test.Configuration.xml");
		framework.AddService(typeof(IMessageHandler), messages);
		framework.Startup();
		ui = (IUIFramework)framework.GetService(typeof(IUIFramework));
		service = (IObjectStoreUI)framework.GetService(typeof(IObjectStoreUI));
	}

	private void Run(string command, params object[] parameters)
	{
		((ISyritiaCommandManager)ui).GetCommandInfo(command).Execute(string.Empty, ui.MainForm, parameters);
	}

	private ISolution Solution
	{
		get { return service.ObjectStore.Solution; }
	}

	/// <summary>A new solution saved to a file of the test folder.</summary>
	private string SavedSolution()
	{
		Run("File.New");
		string file = Path.Combine(folder, "plant" + FileTypes.Project);
		Solution.SaveAs(file);
		Run("File.Close");
		return file;
	}

	[Fact]
	public void ARenameInTheSolutionViewIsUndoneRedoneSavedAndOpenedAgain()
	{
		Start();
		string file = SavedSolution();
		service.OpenSolution(file);
		IStructureViewControl tree = ((SolutionView)ui.ControlBarFrames["Solution"].Control).StructureViewControl;
		Assert.Same(Solution.WorkingProject, tree.RootObject);
		Assert.Equal("Test - plant.xprj", ui.MainForm.Text);

		tree.StructureProvider.SetDisplayName(tree.StructureProvider.GetNodeObject(Solution.WorkingProject), "Plant A");
		var project = (IDomainProject)Solution.WorkingProject;
		Assert.Equal("Test - plant.xprj*", ui.MainForm.Text);
		Run("Edit.Undo");
		Assert.Equal("Project", project.DisplayName);
		Run("Edit.Redo");
		Run("File.Save");
		Assert.Equal("Test - plant.xprj", ui.MainForm.Text);
		Run("File.Close");
		Assert.Equal("Test", ui.MainForm.Text);

		service.OpenSolution(file);
		Assert.Equal("Plant A", ((IDomainProject)Solution.WorkingProject).DisplayName);
		Assert.Equal(file, service.RecentFiles.Single().Path);
		Assert.Empty(messages.Errors);
	}

	[Fact]
	public void TheStartupChoiceOfTheOptionsPageOpensTheLastSolutionAtTheNextStart()
	{
		Start();
		string file = SavedSolution();
		service.OpenSolution(file);
		var page = new ObjectStoreUIOptionsPageControl { Site = new Site(framework) };
		page.Initialize();
		((RadioButton)page.Controls.Find("checkBoxOpenLastOpenedSolutionOrNewSolution", true)[0]).Checked = true;
		page.Apply();
		Assert.True(framework.Terminate());

		Start();
		ui.MainForm.Show();
		for (int i = 0; i < 20 && !Solution.IsOpen; i++)
		{
			Application.DoEvents();
			Thread.Sleep(50);
		}
		Assert.Equal(file, Solution.ConnectionString);
	}

	[Fact]
	public void AMissingFileGivesItsMessageAndLeavesTheRecentFiles()
	{
		Start();
		string file = SavedSolution();
		service.OpenSolution(file);
		Run("File.Close");
		File.Delete(file);

		service.OpenSolution(file);

		Assert.False(Solution.IsOpen);
		Assert.Contains(file, messages.Errors.Single());
		Assert.Empty(service.RecentFiles);
	}

	[Fact]
	public void AnUnreadableFileGivesTheOpenFailedMessage()
	{
		Start();
		string file = Path.Combine(folder, "broken" + FileTypes.Project);
		File.WriteAllText(file, "not a solution");

		service.OpenSolution(file);

		Assert.False(Solution.IsOpen);
		Assert.Equal(new[] { "Failed to open existing solution " + file + "." }, messages.Errors);
	}

	[Fact]
	public void AnOlderSolutionIsUpgradedByTheConfiguredUpgraderAndOpened()
	{
		Start();
		string file = SavedSolution();
		XDocument document = XDocument.Load(file);
		document.Root.SetAttributeValue("Version", "0.9");
		document.Save(file);

		service.OpenSolution(file);

		Assert.True(Solution.IsOpen);
		Assert.Equal("1.0", (string)XDocument.Load(file).Root.Attribute("Version"));
		Assert.Single(messages.Information);
	}

	[Fact]
	public void TheProjectCatalogCannotBeRemovedButAnAddedCatalogCan()
	{
		Start();
		service.ObjectStore.Configuration.UseProjectCatalog = true;
		Run("File.New");
		ICatalog projectCatalog = Solution.Catalogs["prjcat"];
		ICatalog motors = Solution.CreateCatalog("Motors", CatalogMode.Embedded);
		IContext selected = ui.GetContext("Syritia.ObjectStore.SelectedCatalog");
		Command remove = ((ISyritiaCommandManager)ui).GetCommandInfo("RemoveCatalog").Command;

		selected.Value = projectCatalog;
		Assert.Equal(CommandStates.Disabled, remove.GetCommandState(ui.MainForm));
		selected.Value = motors;
		Run("RemoveCatalog");

		Assert.Equal(new[] { "prjcat" }, Solution.Catalogs.Keys);
	}

	[Fact]
	public void AFailedSaveReturnsFalse()
	{
		Start();
		string file = SavedSolution();
		service.OpenSolution(file);
		((IDomainProject)Solution.WorkingProject).DisplayName = "Plant A";
		File.Delete(file);
		Directory.CreateDirectory(file);

		Assert.False(service.SaveSolution(false));
		Assert.Single(messages.Errors);
	}

	[Fact]
	public void ObjectsMovedIntoAListKeepTheirOrder()
	{
		Start();
		Run("File.New");
		var folders = new IDomainObject[3];
		for (int i = 0; i < folders.Length; i++)
		{
			folders[i] = (IDomainObject)service.ObjectStore.DomainObjectManager.CreateDomainObject(typeof(IDomainCatalogFolder));
			((IDomainProject)Solution.WorkingProject).Contents.Add(folders[i]);
		}
		var target = ((IDomainCatalogFolder)folders[2]).Contents;
		IClipboardManager clipboard = service.ObjectStore.ClipboardManager;

		new MoveChildrenCommand(service.ObjectStore, clipboard.GetDropData(clipboard.GetDragData(new object[] { folders[0], folders[1] })), target, 0).Execute();

		Assert.Equal(new[] { folders[0], folders[1] }, target);
	}

	[Fact]
	public void ADoubleClickInTheSolutionViewGivesTheObjectOfTheNode()
	{
		Start();
		Run("File.New");
		ui.MainForm.Show();
		var tree = (StructureTreeView)((SolutionView)ui.ControlBarFrames["Solution"].Control).StructureViewControl;
		var inner = (TreeView)tree.Controls[0];
		object clicked = null;
		tree.DoubleClickObject += (sender, e) => clicked = e.TagObject;
		System.Drawing.Rectangle bounds = inner.Nodes[0].Bounds;
		Cursor.Position = inner.PointToScreen(new System.Drawing.Point(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2));

		typeof(Control).GetMethod("OnDoubleClick", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(inner, new object[] { EventArgs.Empty });

		Assert.Same(Solution.WorkingProject, clicked);
	}

	[Fact]
	public void ResizingTheTreeRaisesItsResizeEvent()
	{
		using (var tree = new StructureTreeView())
		{
			bool resized = false;
			tree.Controls[0].Resize += delegate { resized = true; };
			tree.Controls[0].Size = new System.Drawing.Size(120, 90);
			Assert.True(resized);
		}
	}
}
