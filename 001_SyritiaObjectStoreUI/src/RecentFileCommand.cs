using System.IO;

using Syritia.Components;
using Syritia.UIFramework;


namespace Syritia.ObjectStoreUI 
{
	/// <summary>
	/// Command for opening one entry in the most Recently Used list.
	/// </summary>
	internal class RecentFileCommand : Command
	{

		private IObjectStoreUI service;
		private string path;


		public RecentFileCommand(string path, IObjectStoreUI service, int index)
		{
			this.service = service;
			this.path = path;
			// Matches the SystemName "File.Recent" + index set in RecentFilesCollectionCommand, so
			// index must be the entry's list position.
			OriginalName = "File.Recent" + index;
		}
		
		
      
		/// <summary>
		/// Returns the state of this command
		/// </summary>
		public override CommandStates GetCommandState(object context, params object[] parameters)
		{
			return CommandStates.Enabled;
		}


		/// <summary>
		/// Executes the command
		/// </summary>
		protected override void OnExecute(object context, params object[] parameters)
		{
			try{
				// Any exception while opening drops the path from the recent list and is not
				// reported, so a missing or broken file disappears from the menu.
				service.OpenSolution(path);
			}
			catch
			{
				service.RemoveRecentFile(path);
			}
			
		}

	}
}
