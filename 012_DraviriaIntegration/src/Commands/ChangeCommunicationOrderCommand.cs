/*
 * Wraps a request to move one communication path to a new position as a command: callers set
 * Communication and Index after construction, and DoExecute hands both to the configuration
 * service's ChangeCommunicationOrder.
 */
using System;

using Syritia.ObjectStore;
using Draviria.Integration;
using Draviria.IntegrationDomain;

namespace Draviria.Integration.Commands
{
	/// <summary>
	///  通信パスの並び順を変更させるColdDataに登録するCommand
	/// </summary>
	public class ChangeCommunicationOrderCommand : CommandBase
	{
		private IConfiguration mConfiguration;
		private IDevice mCommunication;
		private int mIndex;
		public ChangeCommunicationOrderCommand(IObjectStore objectStore, IConfiguration configuration)
			: base(objectStore)
		{
			mConfiguration = configuration;
			mCommunication = null;
			mIndex = 0;
		}
		public override string CommandName
		{
			get { return "ChangeCommunicationOrder"; }
		}

		/// <summary>
		/// 並びを変更する通信パス
		/// </summary>
		public IDevice Communication
		{
			get { return mCommunication; }
			set { mCommunication = value; }
		}

		/// <summary>
		/// 新しいインデックス
		/// </summary>
		public int Index
		{
			get { return mIndex; }
			set { mIndex = value; }
		}

		/// <summary>
		/// Passes the stored values as they stand, so a Communication still null from the
		/// constructor, or Index still 0, reaches ChangeCommunicationOrder unchanged.
		/// </summary>
		protected override void DoExecute()
		{
			mConfiguration.ChangeCommunicationOrder(mCommunication, mIndex);
		}


	}
}
