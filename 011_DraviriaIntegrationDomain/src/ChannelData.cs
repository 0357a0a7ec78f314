/*
 * Defines a persistent channel object that holds a tag, a display name and a description, and owns
 * a composed list of devices. Its state is saved and loaded in two ways, both keyed by the same
 * name constants. GetObjectData and the SerializationInfo constructor handle .NET serialization,
 * and OnWriting and OnReading handle the object store's field writer and reader. Each Create
 * overload hands off to a matching constructor, one each for loading from the store, copying and
 * new creation. Clone and the copy constructors run the base copy first and then the private
 * SetState, which copies the three strings. Move changes a device's position inside the Devices
 * composition.
 */
using System;
using System.Runtime.Serialization;
using System.ComponentModel;
using System.Collections.Generic;
using System.Security.Permissions;
using System.Xml.Serialization;
using Syritia.Internal.ObjectStore.Data;
using Syritia.Internal.ObjectStore.Model;
using Syritia.Internal.ObjectStore.Model.Design;
using Syritia.ObjectStore;
using Syritia.Internal.ObjectStore.DomainObjects;
using Syritia.ObjectStore.DomainObjects;

namespace Draviria.IntegrationDomain
{
    /// <summary>
    /// チャンネル定義
    /// </summary>
    [Serializable]
    public class ChannelData
        : DomainObject, IChannelData
    {
        /// <summary>
        /// ChannelTag is saved, read back and copied by SetState.
        /// </summary>
        private string mChannelTag = String.Empty;

        /// <summary>
        /// チャンネルタグ(表示項目に非公開)
        /// </summary>
        [Persistent]
        [Browsable(false)]
        public virtual string ChannelTag
        {
            get { return mChannelTag; }
            // Assigns the field directly rather than through SetField, so setting the tag raises
            // no change notification from this class.
            set { mChannelTag = value; }
        }

        /// <summary>
        /// This key is shared by SerializationInfo and the field reader and writer, so changing it
        /// stops data saved under the old key from being read back.
        /// </summary>
        private const string PropertyNameChannelTag = "ChannelTag";


        /// <summary>
        /// Starts empty rather than null. SetState compares it with the original's value before
        /// copying.
        /// </summary>
        private string mDisplayName = String.Empty;

        /// <summary>
        /// 表示名
        /// </summary>
        [Persistent]
        [ReadOnly(true)]
        [LocalizedDisplayName("DisplayName")]
        [DefaultName()]
        public virtual string DisplayName
        {
            get
            {
                return mDisplayName;
            }
            set
            {
                // Goes through the base SetField helper with the property's name constant, unlike
                // ChannelTag's plain assignment.
                SetField<string>(PropertyNameDisplayName, ref mDisplayName, value);
            }
        }

        private const string PropertyNameDisplayName = "DisplayName";

        private string mDescription = String.Empty;

        /// <summary>
        /// チャンネルの説明
        /// </summary>
        [Browsable(false)]
        [Persistent]
        public virtual string Description
        {
            get
            {
                return mDescription;
            }
            set
            {
                // Same SetField route as DisplayName, keyed by the Description constant.
                SetField<string>(PropertyNameDescription, ref mDescription, value);
            }
        }

        private const string PropertyNameDescription = "Description";

        /// <summary>
        /// 機器定義
        /// </summary>
        /// <remarks>機器コレクションは、本オブジェクトの配下オブジェクト</remarks>
        [Browsable(false)]
        [Composition]
        public virtual IList<IDeviceData> Devices
        {
            get
            {
                // A new CompositionList wrapper is built on each read, bound to this object and
                // the "Devices" composition name, so two reads give two wrapper instances. Move
                // depends on this getter returning a CompositionList for its cast.
                return new CompositionList<IDeviceData>(this, CompositionNameDevices);
            }
        }
        // リスト構成関係上、IDeviceData として配置転換。
        // Browssableに関して、
        // Composition属性を持っていると複合コレクションも表示されるようだが
        // 「&」表記になる。

        /// <summary>機器構成への参照を取得します。</summary>
        private const string CompositionNameDevices = "Devices";

        /// <summary>
        /// 機器の移動を行う
        /// </summary>
        /// <param name="deviceData">移動対象の機器</param>
        /// <param name="index"></param>
        public virtual void Move(IDeviceData deviceData, int index)
        {
            // listへのキャスト
            CompositionList<IDeviceData> list = Devices as CompositionList<IDeviceData>;

            //移動対象の機器の現在のindex位置を取得
            int oldIndex = list.IndexOf(deviceData);

            // 挿入順が旧Indexより後ろの場合は調整を行う
            if (oldIndex < index)
            {
                // When moving forward, the target index is raised by one before the call. For
                // example, a device at 1 moved to index 3 passes 4 to list.Move.
                list.Move(deviceData, list, index + 1);
            }
            else
            {
                // When moving backward or to the same slot, the index is passed as given, so a
                // move from 3 to 1 passes 1. If IndexOf reports -1 for a device that is not in the
                // list, the forward branch is taken for any index of zero or more.
                list.Move(deviceData, list, index);
            }
        }

        /// <summary>名称</summary>
        [Browsable(false)]
        public override string Name
        {
            get
            {
                // The getter and setter both defer to the base. The override adds only the
                // Browsable(false) attribute.
                return base.Name;
            }
            set
            {
                base.Name = value;
            }
        }

        /// <summary>システムパス</summary>
        [TypeConverter(typeof(SystemPathConverter))]
        [Browsable(false)]
        public string[] SystemPath
        {
            // Declared without override, so it hides the base SystemPath while returning the same
            // value. The converter and Browsable attributes attach to this declaration.
            get { return base.SystemPath; }
        }

        /// <summary>自身のインスタンスに対応するインターフェイスのタイプ</summary>
        [Browsable(false)]
        public override Type InterfaceType
        {
            get
            {
                // Reports IChannelData as the interface for instances of this class.
                return typeof(IChannelData);
            }
        }

        /// <summary>このオブジェクト型導出クラスのクローンメソッド</summary>
        /// <returns>クローンオブジェクト</returns>
        /// <remarks>
        /// <para>クローンを作成します。
        /// 必ず SetState メソッドを呼び出し、現在のインスタンスの状態を設定してください。</para>
        /// </remarks>
        public override AutomationObject Clone()
        {
            // The copy constructor runs the base copy and then the private SetState, so the clone
            // carries the tag, display name and description.
            ChannelData clone = new ChannelData(this);
            return clone;
        }

        /// <summary>memento の状態を当インスタンスに転写</summary>
        /// <param name="memento">保管コピーオブジェクト</param>
        /// <remarks>クローンメソッドで使用</remarks>
        protected override void SetState(AutomationObject memento)
        {
            // Base state is copied first, then the fields of this type. The memento must be a
            // ChannelData, because the as-cast otherwise hands null to the private overload, which
            // reads its fields.
            base.SetState(memento);

            SetState(memento as ChannelData);

        }

        /// <summary>クローンメソッドで使用</summary>
        /// <param name="original"></param>
        private void SetState(ChannelData original)
        {
            // The tag, DisplayName and Description are copied here. The devices are left
            // to the base copy or not copied at all.
            this.mChannelTag = original.mChannelTag;
            // DisplayName and Description are each copied only when they differ, and each copy
            // raises OnPropertyChanged with its property name. The tag above is copied with no
            // notification.
            if (this.mDisplayName != original.mDisplayName)
            {
                this.mDisplayName = original.mDisplayName;
                OnPropertyChanged(PropertyNameDisplayName);
            }
            if (this.mDescription != original.mDescription)
            {
                this.mDescription = original.mDescription;
                OnPropertyChanged(PropertyNameDescription);
            }
        }


        /// <summary>
        /// 既存データベースからデータの読み出しを行う際に、インスタンス生成に使用します
        /// </summary>
        /// <param name="root">この生成によるルートの設定値</param>
        /// <param name="container">親コンポジション</param>
        /// <param name="instanceID">インスタンスID</param>
        /// <param name="name">名称</param>
        /// <param name="index">コンテナ内部で一意のインデックス</param>
        /// <param name="switches">オプション</param>
        /// <param name="parent">親ノード</param>
        /// <returns>インスタンス</returns>
        public override AutomationObject Create(
            AutomationRoot root
            , AutomationComposite container
            , int instanceID
            , string name
            , int index
            , short switches
            , AutomationComposite parent)
        {
            // Factory for loading from the store. It forwards all seven arguments to the matching
            // constructor.
            return new ChannelData(root, container, instanceID, name, index, switches, parent);
        }

        /// <summary>クローンメソッドで使用</summary>
        /// <param name="original">オリジナルオブジェクト</param>
        /// <param name="parent">親コンポジション</param>
        /// <param name="args">コピー時のオプション引数</param>
        /// <returns>インスタンス</returns>
        public override AutomationObject Create(AutomationObject original
            , AutomationComposite parent
            , CopyArguments args)
        {
            // Factory for copying. The explicit cast throws InvalidCastException if original is
            // not a ChannelData.
            return new ChannelData((ChannelData)original, parent, args);
        }

        /// <summary>新規インスタンス生成時に使用します</summary>
        /// <param name="root">この生成によるルートの設定値</param>
        /// <param name="name">名称</param>
        /// <param name="args">初期化引数</param>
        /// <returns>インスタンス</returns>
        public override AutomationObject Create(AutomationRoot root
            , string name
            , InitializeArgs args)
        {
            // Factory for a new instance. It forwards root, name and the initialization arguments.
            return new ChannelData(root, name, args);
        }

        /// <summary>直列化オブジェクトに本インスタンスの状態を保管する</summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Base data is stored first, then the three strings under the same keys the
            // SerializationInfo constructor reads back.
            base.GetObjectData(info, context);
            info.AddValue(PropertyNameChannelTag, mChannelTag, typeof(string));
            info.AddValue(PropertyNameDisplayName, mDisplayName, typeof(string));
            info.AddValue(PropertyNameDescription, mDescription, typeof(string));
        }

        /// <summary>読み込み中に発生するイベント</summary>
        /// <param name="reader"></param>
        protected override void OnReading(IFieldReader reader)
        {
            // The base reads its own fields first. Then the three strings are read under the keys
            // OnWriting uses.
            base.OnReading(reader);

            this.mChannelTag = reader.ReadValue<string>(PropertyNameChannelTag);
            this.mDisplayName = reader.ReadValue<string>(PropertyNameDisplayName);
            this.mDescription = reader.ReadValue<string>(PropertyNameDescription);
        }

        /// <summary>書き出し中に発生するイベント</summary>
        /// <param name="writer"></param>
        protected override void OnWriting(IFieldWriter writer)
        {
            // Base fields are written first, then the three strings, in the same order OnReading
            // reads them.
            base.OnWriting(writer);

            writer.Write(PropertyNameChannelTag, this.mChannelTag);
            writer.Write(PropertyNameDisplayName, this.mDisplayName);
            writer.Write(PropertyNameDescription, this.mDescription);
        }

        /// <summary>デフォルトコンストラクタ</summary>
        /// <remarks>
        /// あらゆる型に関係するコードはパーサにより自動作成されます。
        /// この行を消去しないでください。
        /// 新規プロパティなどを追加する場合はパーサでコードを再作成してください。
        /// オリジナルコードに追加したい場合は、次のマークの手前に入れて保存してください。
        /// </remarks>
        public ChannelData()
        { }

        /// <summary>
        /// 既存データベースからデータの読み出しを行う際に、インスタンス生成に使用します
        /// </summary>
        /// <param name="root">この生成によるルートの設定値</param>
        /// <param name="container">親コンポジション</param>
        /// <param name="id">インスタンスID</param>
        /// <param name="name">名称</param>
        /// <param name="index">コンテナ内部で一意のインデックス</param>
        /// <param name="switches">オプション</param>
        /// <param name="parent">親ノード</param>
        public ChannelData(AutomationRoot root
            , AutomationComposite container
            , int id
            , string name
            , int index
            , short switches
            , AutomationComposite parent)
            : base(root, container, id, name, index, switches, parent)
        { }

        /// <summary>
        /// 新規インスタンス生成時に使用します
        /// </summary>
        /// <param name="root">この生成によるルートの設定値</param>
        /// <param name="name">名称</param>
        /// <param name="args">初期化引数</param>
        public ChannelData(AutomationRoot root
            , string name
            , InitializeArgs args)
            : base(root, name, args)
        { }

        /// <summary>
        /// クローン
        /// </summary>
        /// <param name="original">オリジナルオブジェクト</param>
        /// <param name="parent">親コンポジション</param>
        /// <param name="args">コピー時のオプション引数</param>
        public ChannelData(ChannelData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            // Runs after the base copy constructor and copies the three strings from original.
            this.SetState(original);
        }

        /// <summary>
        /// クローン
        /// </summary>
        /// <param name="original">オリジナルオブジェクト</param>
        public ChannelData(ChannelData original)
            : base(original)
        {
            this.SetState(original);
        }

        /// <summary>
        /// デシリアライズ
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public ChannelData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Restores the three strings that GetObjectData stored, under the same keys.
            this.mChannelTag = info.GetString(PropertyNameChannelTag);
            this.mDisplayName = info.GetString(PropertyNameDisplayName);
            this.mDescription = info.GetString(PropertyNameDescription);
        }

        /// <summary>
        /// デフォルトコンストラクタの終わり
        /// </summary>
    }
}
