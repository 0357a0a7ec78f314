/*
 * Creates a new program domain object of a configured interface type and adds it to a collection
 * under a display name unique within that collection. ProgramCollectionData and
 * ProgramDataInterfaceType must be set before Execute. If either of them, or the store's domain
 * object manager, is null, DoExecute does nothing. The name is the object's own display name, or
 * the resource default, plus a counter starting at 1, checked by IsDuplicateDisplayName.
 */
using System;

using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;

using Draviria.IntegrationDomain;
using Draviria.Integration.Properties;

namespace Draviria.Integration.Commands
{
	/// <summary>
	/// CreateNewProgramコマンドクラスです。
	/// 
	/// 現在選択している親ノード内に新規プログラムを追加
	/// </summary>
	public class CreateNewProgramCommand : CommandBase
	{
		//=======================================================
		// private variables.
		//=======================================================
		private IProgramCollectionData  mProgramCollectionData;
		private Type  					mProgramDataInterfaceType;


		//=======================================================
		// Constructors.
		//=======================================================

		//=======================================================
		/// <summary>
		/// CreateNewProgramコマンドクラスのコンストラクタです。
		/// 
		/// 現在選択している親ノード内に新規プログラムを追加
		/// </summary>
		/// <param name="objectStore"></param>
		//=======================================================
		public CreateNewProgramCommand( IObjectStore objectStore )
			: base( objectStore )
		{
		}

		//=======================================================
		//public properties. 
		//=======================================================
		/// <summary>
		/// CreateNewProgramコマンドクラスの名前を取得する
		/// </summary>
		public override string CommandName
		{
			get { return "CreateNewProgram"; }
		}


		//=======================================================
		/// <summary>
		/// 現在選択しているフォルダ
		/// </summary>
		//=======================================================
		public IProgramCollectionData ProgramCollectionData
		{
			get { return mProgramCollectionData; }
			set { mProgramCollectionData = value; }
		}


		//=======================================================
		/// <summary>
		/// 作成するプログラムデータのインタフェース型
		/// </summary>
		//=======================================================
		public Type ProgramDataInterfaceType
		{
			get { return mProgramDataInterfaceType; }
			set { mProgramDataInterfaceType = value; }
		}


		//------------------------------------------------
		// CommandBaseからの継承内容
		// Syritia.ObjectStore.ObjectStore
		// 
		// protected override void DoExecute()
		// リポジトリへの登録内容
		// ※このメソッドを実装しないといけない。
		//------------------------------------------------
		#region 　DoExecute
		protected override void DoExecute()
		{
			// A null ObjectStore gives a null manager through the null-conditional, which makes
			// the command a no-op.
			IDomainObjectManager domainObjectManager = ObjectStore?.DomainObjectManager;
			if ( mProgramCollectionData != null &&
				 mProgramDataInterfaceType != null &&
				 domainObjectManager != null )
			{
				// The as cast yields null when the created object is not an IProgramData, and then
				// nothing is added.
				IProgramData programData = domainObjectManager.CreateDomainObject( mProgramDataInterfaceType ) as IProgramData;
				if ( programData != null )
				{
					string name = programData.DisplayName;
					if ( string.IsNullOrEmpty( name ) )
					{
						name = DisplayNames.DefaultProgramName;
					}

					// A number is always appended, even when the bare name is unused.
					int i = 1;
					bool isDuplicateName = true;
					string displayName = string.Empty;

					// Example: base "Program" with "Program1" and "Program2" already present tries
					// 1 and 2, then stops on "Program3".
					while ( isDuplicateName )
					{
						displayName = name + i.ToString();
						isDuplicateName = IsDuplicateDisplayName( displayName );
						i++;
					}

					programData.DisplayName = displayName;

					// The name is settled before adding, so the new item never collides with
					// itself in the duplicate check.
					mProgramCollectionData.Items.Add( programData );
				}
			}
		}
		#endregion

		//=======================================================
		// 同一名のプログラムの有無
		//=======================================================
		#region 　IsDuplicateDisplayName
		protected bool IsDuplicateDisplayName( string displayName )
		{
			bool isDuplicate = false;
			// The foreach casts each item to IProgramData and throws if an item is not one.
			// Matching uses ordinal, case-sensitive string equality.
			foreach ( IProgramData data in mProgramCollectionData.Items )
			{
				if ( data.DisplayName == displayName )
				{
					isDuplicate = true; 
					break;
				}
			}

			return isDuplicate;
		}
		#endregion
	}
}
