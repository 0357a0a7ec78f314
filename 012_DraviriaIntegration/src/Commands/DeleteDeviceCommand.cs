/*
 * Removes one device from the configuration given at construction. DeleteDevice must be set before
 * Execute. DoExecute hands it to IConfiguration.DeleteDevice unchanged, without a null check.
 */
using Syritia.ObjectStore;

namespace Draviria.Integration.Commands
{
	/// <summary>
	/// Deleteデバイスコマンドクラスです。
	/// </summary>
	public class DeleteDeviceCommand : CommandBase
	{
		//=======================================================
		// private variables.
		//=======================================================

		private IConfiguration  mConfiguration;
		private IDevice  		mDevice;

		//=======================================================
		// Constructors.
		//=======================================================

		/// <summary>
		/// DeleteDeviceCommand クラスのコンストラクタです。
		/// <param name="objectStore">ObjectStoreクラス</param>
		/// <param name="configuration">Configurationクラス</param>
		/// </summary>
		public DeleteDeviceCommand( IObjectStore objectStore, IConfiguration configuration )
			: base( objectStore )
		{
			// The configuration is held for the command's lifetime, and every execution deletes
			// from it.
			mConfiguration = configuration;
		}

		//=======================================================
		// public properties.
		//=======================================================

		/// <summary>
		/// Deleteデバイスの名前を取得する。
		/// Commandに実装が必要です。
		/// </summary>
		public override string CommandName
		{
			get { return "DeleteDevice"; }
		}

		/// <summary>
		/// Configuration内のDeleteDeviceメソッドを利用
		/// したいデバイスのインスタンスを指定する。
		/// </summary>
		public IDevice			DeleteDevice
		{
			get { return mDevice; }
			set { mDevice = value; }
		}


		//=======================================================
		// protected override method.
		//=======================================================
		/// <summary>
		/// Execute時に実行するメソッドになります。
		/// 指定されたデバイスをデバイスリストから削除する。
		/// </summary>
		protected override void DoExecute()
		{
			// Nothing here checks mDevice or mConfiguration. A null configuration throws
			// NullReferenceException, and a null device is handled however DeleteDevice handles
			// it.
			mConfiguration.DeleteDevice( mDevice );
		}
	}
}
