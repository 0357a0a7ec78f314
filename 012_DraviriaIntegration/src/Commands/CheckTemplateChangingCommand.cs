/*
 * Holds a list of user template changes, each an item add, item remove or value change with its ID
 * and its old and new values, on a command whose execution does nothing. Callers fill the list
 * with StoreTemplateChanging and read it back through Changes.
 */
using System.Collections.Generic;
using Syritia.ObjectStore;

namespace Draviria.Integration.Commands
{
	public struct UserTemplateChanging
	{
		public string ID;
		public CheckTemplateChangingCommand.ChangeTypes ChangeType;
		public string PreviousValue;
		public string SettingValue;
	}

	/// <summary>
	/// ユーザーテンプレートの変更内容(アイテムの追加・削除、値の変更)を保持するコマンドです。
	/// </summary>
	public class CheckTemplateChangingCommand : CommandBase
	{
		private IDevice mDevice;
		private List<UserTemplateChanging> mChanges;

		public enum ChangeTypes { AddItem = 1, RemoveItem = 2, ChangeValue = 3}

		public CheckTemplateChangingCommand(IObjectStore objectStore, IDevice device ) : base(objectStore)
		{
			this.mDevice = device;
			this.mChanges = new List<UserTemplateChanging>();
		}

		public override string CommandName
		{
			get { return "UserTemplateChangeTag"; }
		}

		public IList<UserTemplateChanging> Changes
		{
			// AsReadOnly wraps the live list, so a view returned earlier still shows later
			// StoreTemplateChanging calls, but callers cannot add or remove through it.
			get { return this.mChanges.AsReadOnly(); }
		}

		public void StoreTemplateChanging(string id, ChangeTypes dowhat, string previous, string value)
		{
			UserTemplateChanging change = new UserTemplateChanging();
			change.ID = id;
			change.ChangeType = dowhat;
			change.PreviousValue = previous;
			change.SettingValue = value;
			this.mChanges.Add(change);
		}



		protected override void DoExecute()
		{
		}
	}
}
