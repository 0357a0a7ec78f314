/*
 * Builds the recent-files submenu: while Valid is false, the SubCommandInfos getter rebuilds a
 * list wrapping each service.RecentFiles entry in a RecentFileCommand between two separators,
 * labelled by GetRecentString.
 */
using System;
using System.Collections;
using System.IO;

using Syritia.UIFramework;
using Syritia.Components;


namespace Syritia.ObjectStoreUI
{

	/// <summary>
	/// Command for displaying the list of recently opened files.
	/// </summary>
	public class RecentFilesCollectionCommand : CollectionCommand
	{
		
		private IObjectStoreUI service;

		/// <summary>
		/// While true, SubCommandInfos returns the cached list unchanged.
		/// </summary>
		private bool valid = false;
		public bool Valid
		{
			get{return valid;}
			set{valid = value;}
		}



		private ArrayList subCmdInfos = new ArrayList();

		public RecentFilesCollectionCommand(IObjectStoreUI service)
		{
			OriginalName = "File.RecentFileCollection";
			this.service = service;
		}


		public override IList SubCommandInfos
		{
			get
			{

				if( !valid ){
					subCmdInfos.Clear();
					// The same separator object is added at both ends.
					CommandInfo sep = new CommandInfo();
					sep.DisplayName = "-";
					subCmdInfos.Add(sep);
					

					int i = 0;

					foreach (RecentFileConfigurationItem file in service.RecentFiles)
					{
						Command recFileCmd = new RecentFileCommand(file.Path, service, i);

						CommandInfo recInfo = new CommandInfo();
						recInfo.DisplayName = GetRecentString(file.Path, i);
						// Matches the OriginalName that RecentFileCommand gets for the same index.
						recInfo.SystemName = "File.Recent" + i;
						recInfo.Command = recFileCmd;
						subCmdInfos.Add(recInfo);

						i++;
					}
					subCmdInfos.Add(sep);

				}
				
				return subCmdInfos;
			}
		}


		protected override void OnExecute(object context, params object[] parameters)
		{}



		private static string GetRecentString(string file, int i)
		{

			if( file!=null ){
				string value = file;
				int it = i + 1;
				// Only the first nine entries get an access-key prefix, e.g. index 0 gives "&1
				// path".
				if( i < 9 )
					value = '&' + it.ToString() + ' ' + file;

				int index1, index2;

				// Each pass drops one folder after the first backslash, e.g. "C:\a\b\c" becomes
				// "C:...\b\c", stopping under 51 characters or when fewer than two backslashes
				// remain.
				while( value.Length > 50 ){
					value = value.Replace(":\\", ":...\\");

					index1 = value.IndexOf('\\');
					if( index1 >= 0 ){
						index2 = value.IndexOf('\\', index1+1);
						if( index2 >= 0 )
							value = value.Remove(index1, index2-index1);
						else
							break;
					}
					else
						break;
				}

				return value;
			}
			return "";
		}

	}

}
