/*
 * Defines a persistent object that pairs a string key with a value of any type. It also holds
 * display data (display name, description, template ID, applied time, model code), an Enabled
 * switch, an owning collection and a suffix number. Equals compares only Key and Value. Of this
 * class's own fields, its persistence overrides write and read only Key and Value. They do so
 * through GetObjectData with the SerializationInfo constructor, and through OnWriting with
 * OnReading. In the field store, the value's runtime type name is saved beside it so the reader
 * can choose the matching typed read. Each Create overload pairs with a constructor for loading,
 * copying or new creation.
 */
using System;
using System.Runtime.Serialization;
using System.ComponentModel;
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
    /// 永続化プロパティ定義
    /// </summary>
    [Serializable]
    public class PersistPropertyData
        : DomainObject, IPersistPropertyData
    {
        /// <summary>
        /// Starts empty. Equals still handles a null Key, which matches only another null Key.
        /// </summary>
        private string mKey = String.Empty;

        /// <summary>
        /// プロパティキー
        /// </summary>
        /// <remarks>個別編集での主キー/全編集でのプロパティ名
        /// 全編集を考慮しない場合に使用</remarks>
        [Persistent]
        [Browsable(false)]
        public virtual string Key
        {
            get { return mKey; }
            // Plain assignment, so setting Key raises no change notification.
            set { mKey = value; }
        }

        private const string PropertyNameKey = "Key";

        /// <summary>
        /// Holds any object. OnWriting records its runtime type name so OnReading can restore it as
        /// that type. The TemplateId setter also writes here.
        /// </summary>
        private object mValue = null;

        /// <summary>
        /// 値
        /// </summary>
        /// <remarks>個別編集での値の保管</remarks>
        [Browsable(false)]
        [Persistent]
        public virtual object Value
        {
            get
            {
                return mValue;
            }
            set
            {
                // Any object is accepted, but only the fifteen types listed in OnReading can be
                // read back from the field store. A value of any other type finds no matching
                // branch on read, and the read throws ArgumentException.
                mValue = value;
            }
        }

        private const string PropertyNameValue = "Value";

        /// <summary>
        /// Reference to the collection this entry belongs to. It lives only in memory, because
        /// neither the persistence overrides nor SetState in this class touch it.
        /// </summary>
        private IUserTemplateStoreDataCollection mOwner = null;

        /// <summary>
        /// 所属コレクション
        /// </summary>
        /// <remarks>個別編集での自身が所属するリストの参照</remarks>
        [Browsable(false)]
        public virtual IUserTemplateStoreDataCollection Owner
        {
            get { return mOwner; }
            set { mOwner = value; }
        }

        /// <summary>
        /// Number used as a suffix when properties are duplicated. Like Owner, it lives only in
        /// memory.
        /// </summary>
        private int mSuffixNum = 0;

        /// <summary>
        /// 重複時のサフィックス番号
        /// </summary>
        /// <remarks>個別編集でプロパティが同一だった場合のサフィックスにつける数値</remarks>
        [Browsable(false)]
        public virtual int SuffixNum
        {
            get { return mSuffixNum; }
            set { mSuffixNum = value; }
        }

        private const string PropertyNameSuffixNum = "SuffixNum";

        private const string PropertyNameName = "Name";

        private string mDisplayName = String.Empty;

        /// <summary>
        /// 表示名
        /// </summary>
        /// <remarks>PropertyGridでの表示名</remarks>
        [Browsable(true)]
        [LocalizedDisplayName("DisplayName")]
        [DefaultName]
        public virtual string DisplayName
        {
            get { return mDisplayName; }
            set
            {
                string oldValue = mDisplayName;
                mDisplayName = value;
                // The new value is always stored, but PropertyChanged is raised only while Enabled
                // is true and the value actually changed. An edit made while Enabled is false
                // stays silent and is not reported later when Enabled turns true again, because
                // the Enabled setter only assigns the flag.
                if (mEnabled && oldValue != value)
                {
                    OnPropertyChanged(PropertyNameDisplayName);
                }
            }
        }

        private const string PropertyNameDisplayName = "DisplayName";

        private string mDescription = String.Empty;

        /// <summary>
        /// 説明
        /// </summary>
        /// <remarks>PropertyGridの説明フィールドに表示する説明文</remarks>
        [Browsable(true)]
        [LocalizedDisplayName("Description")]
        public virtual string Description
        {
            get { return mDescription; }
            set
            {
                string oldValue = mDescription;
                mDescription = value;
                // Follows the same rule as DisplayName: the value is always stored, and reported
                // only when enabled and changed.
                if (mEnabled && oldValue != value)
                {
                    OnPropertyChanged(PropertyNameDescription);
                }
            }
        }

        private const string PropertyNameDescription = "Description";

        private string mTemplateId = String.Empty;

        /// <summary>
        /// テンプレートID
        /// </summary>
        [Browsable(false)]
        public virtual string TemplateId
        {
            get { return mTemplateId; }
            set
            {
                // Sets Value as well as TemplateId, so a template ID replaces whatever Value held.
                // For example, setting TemplateId to "T1" leaves Value equal to "T1", which
                // OnWriting then saves under the type name "String".
                mValue = value;
                mTemplateId = value;
            }
        }

        private const string PropertyNameTemplateId = "TemplateId";

        private string mAppliedTime = String.Empty;

        /// <summary>
        /// 適用時刻
        /// </summary>
        /// <remarks>テンプレートの適用時刻</remarks>
        [Browsable(true)]
        [LocalizedDisplayName("AppliedTime")]
        [ReadOnly(true)]
        public virtual string AppliedTime
        {
            get { return mAppliedTime; }
            // Plain assignment with no notification. ReadOnly(true) affects only property-grid
            // editing, not code that sets the property.
            set { mAppliedTime = value; }
        }

        private const string PropertyNameAppliedTime = "AppliedTime";

        private string mModelCode = String.Empty;

        /// <summary>
        /// 型区分
        /// </summary>
        /// <remarks>PropertyGridで表示する型の区分</remarks>
        [Browsable(true)]
        [LocalizedDisplayName("TypeCode")]
        [ReadOnly(true)]
        public virtual string ModelCode
        {
            get { return mModelCode; }
            // Plain assignment with no notification, and read-only only in the property grid, like
            // AppliedTime.
            set { mModelCode = value; }
        }

        private const string PropertyNameModelCode = "ModelCode";

        private bool mEnabled = true;

        /// <summary>
        /// 有効
        /// </summary>
        /// <remarks>オブジェクトの有効/無効処理</remarks>
        [Browsable(false)]
        public virtual bool Enabled
        {
            get
            {
                return mEnabled;
            }
            set
            {
                // Only the DisplayName and Description setters check this flag. It is neither
                // persisted nor copied by this class.
                mEnabled = value;
            }
        }

        /// <summary>名称</summary>
        [Browsable(false)]
        public override string Name
        {
            get
            {
                // The getter and setter both defer to the base. The override adds only
                // Browsable(false).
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
            // value.
            get { return base.SystemPath; }
        }

        /// <summary>自身のインスタンスに対応するインターフェイスのタイプ</summary>
        [Browsable(false)]
        public override Type InterfaceType
        {
            get
            {
                // Reports IPersistPropertyData as the interface type.
                return typeof(IPersistPropertyData);
            }
        }

        /// <summary>オブジェクト比較</summary>
        /// <param name="obj">比較対象オブジェクト</param>
        /// <returns>比較結果</returns>
        /// <remarks>キー値と値を比較する。</remarks>
        public override bool Equals(object obj)
        {
            // Any argument that is not a PersistPropertyData, null included, fails the as-cast and
            // makes the result false.
            PersistPropertyData compobj = obj as PersistPropertyData;
            bool ret;

            if (compobj == null)
            {
                ret = false;
            }
            else
            {
                ret = true;
            }

            if (true == ret)
            {
                // A non-null Key is compared by string equality, which is ordinal and
                // case-sensitive. A null Key matches only a null Key.
                if (mKey != null)
                {
                    ret = mKey.Equals(compobj.mKey);
                }
                else
                {
                    if (compobj.mKey != null)
                    {
                        ret = false;
                    }
                }
            }

            if (true == ret)
            {
                // Value is compared with the stored object's own Equals, so boxed values must also
                // match in type. A boxed int 5 and a boxed long 5 are unequal, while two boxed int
                // 5 values are equal. The display fields, Owner and SuffixNum play no part.
                if (mValue != null)
                {
                    ret = mValue.Equals(compobj.mValue);
                }
                else
                {
                    if (compobj.mValue != null)
                    {
                        ret = false;
                    }
                }
            }

            return ret;
        }

        /// <summary>このオブジェクト型導出クラスのクローンメソッド</summary>
        /// <returns>クローンオブジェクト</returns>
        /// <remarks>
        /// <para>クローンを作成します。
        /// 必ず SetState メソッドを呼び出し、現在のインスタンスの状態を設定してください。</para>
        /// </remarks>
        public override AutomationObject Clone()
        {
            // The copy constructor runs the base copy and then the private SetState.
            PersistPropertyData clone = new PersistPropertyData(this);
            return clone;
        }

        /// <summary>memento の状態を当インスタンスに転写</summary>
        /// <param name="memento">保管コピーオブジェクト</param>
        /// <remarks>クローンメソッドで使用</remarks>
        protected override void SetState(AutomationObject memento)
        {
            // Base state is transferred first. Then the overload for this type runs with the
            // memento cast to PersistPropertyData.
            base.SetState(memento);

            SetState(memento as PersistPropertyData);

        }

        /// <summary>クローンメソッドで使用</summary>
        /// <param name="original"></param>
        private void SetState(PersistPropertyData original)
        {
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
            return new PersistPropertyData(root, container, instanceID, name, index, switches, parent);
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
            // not a PersistPropertyData.
            return new PersistPropertyData((PersistPropertyData)original, parent, args);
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
            return new PersistPropertyData(root, name, args);
        }

        /// <summary>直列化オブジェクトに本インスタンスの状態を保管する</summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Only Key and Value are stored here, and the SerializationInfo constructor reads back
            // exactly these two. The display fields, Enabled, Owner and SuffixNum are left out.
            base.GetObjectData(info, context);
            info.AddValue(PropertyNameKey, this.mKey, typeof(string));
            info.AddValue(PropertyNameValue, this.mValue);
        }

        /// <summary>読み込み中に発生するイベント</summary>
        /// <param name="reader"></param>
        protected override void OnReading(IFieldReader reader)
        {
            // Base fields are read before this class's own, matching the order OnWriting uses.
            base.OnReading(reader);

            this.mKey = reader.ReadValue<string>(PropertyNameKey);

            // The type name saved by OnWriting decides which typed read follows. These are short
            // Type.Name strings such as "Int32" or "String", not namespace-qualified names.
            string sValueType = reader.ReadValue<string>(PropertyNameValueType);

            if (sValueType == null)
            {
                this.mValue = null;
            }
            else if (sValueType == typeof(string).Name)
            {
                // Each branch compares against typeof(...).Name, the same short name OnWriting
                // records.
                this.mValue = reader.ReadValue<string>(PropertyNameValue);
            }
            else if (sValueType == typeof(bool).Name)
            {
                this.mValue = reader.ReadValue<bool>(PropertyNameValue);
            }
            else if (sValueType == typeof(sbyte).Name)
            {
                this.mValue = reader.ReadValue<sbyte>(PropertyNameValue);
            }
            else if (sValueType == typeof(byte).Name)
            {
                this.mValue = reader.ReadValue<byte>(PropertyNameValue);
            }
            else if (sValueType == typeof(Char).Name)
            {
                this.mValue = reader.ReadValue<Char>(PropertyNameValue);
            }
            else if (sValueType == typeof(System.DateTime).Name)
            {
                this.mValue = reader.ReadValue<System.DateTime>(PropertyNameValue);
            }
            else if (sValueType == typeof(short).Name)
            {
                this.mValue = reader.ReadValue<short>(PropertyNameValue);
            }
            else if (sValueType == typeof(ushort).Name)
            {
                this.mValue = reader.ReadValue<ushort>(PropertyNameValue);
            }
            else if (sValueType == typeof(int).Name)
            {
                // Worked case: an int Value of 5 is written under the type name "Int32" and read
                // back here through ReadValue<int> as a boxed int. This keeps the type that Equals
                // depends on.
                this.mValue = reader.ReadValue<int>(PropertyNameValue);
            }
            else if (sValueType == typeof(uint).Name)
            {
                this.mValue = reader.ReadValue<uint>(PropertyNameValue);
            }
            else if (sValueType == typeof(long).Name)
            {
                this.mValue = reader.ReadValue<long>(PropertyNameValue);
            }
            else if (sValueType == typeof(ulong).Name)
            {
                this.mValue = reader.ReadValue<ulong>(PropertyNameValue);
            }
            else if (sValueType == typeof(decimal).Name)
            {
                this.mValue = reader.ReadValue<decimal>(PropertyNameValue);
            }
            else if (sValueType == typeof(float).Name)
            {
                this.mValue = reader.ReadValue<float>(PropertyNameValue);
            }
            else if (sValueType == typeof(double).Name)
            {
                this.mValue = reader.ReadValue<double>(PropertyNameValue);
            }
            else
            {
                // An unknown type name stops the load. A missing name is read as a null value.
                throw new ArgumentException();
            }
        }

        /// <summary>
        /// Key for the runtime type name stored beside Value. Only the field writer and reader use
        /// it; GetObjectData does not.
        /// </summary>
        private const string PropertyNameValueType = "ValueType";

        /// <summary>書き出し中に発生するイベント</summary>
        /// <param name="writer"></param>
        protected override void OnWriting(IFieldWriter writer)
        {
            base.OnWriting(writer);

            // Key is written unconditionally. Value and its type name are written only when Value
            // is non-null.
            writer.Write(PropertyNameKey, this.mKey);
            // A null Value writes neither a type nor a value, and the reader then loads it as null.
            if (this.mValue != null)
            {
                Type valueType = this.mValue.GetType();
                if (valueType != null)
                {
                    // The short Type.Name is written before the value itself, and it is the exact
                    // string OnReading matches against.
                    writer.Write(PropertyNameValueType, valueType.Name);
                    writer.Write(PropertyNameValue, mValue);
                }
            }
        }

        /// <summary>デフォルトコンストラクタ</summary>
        /// <remarks>
        /// あらゆる型に関係するコードはパーサにより自動作成されます。
        /// この行を消去しないでください。
        /// 新規プロパティなどを追加する場合はパーサでコードを再作成してください。
        /// オリジナルコードに追加したい場合は、次のマークの手前に入れて保存してください。
        /// </remarks>
        public PersistPropertyData()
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
        public PersistPropertyData(AutomationRoot root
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
        public PersistPropertyData(AutomationRoot root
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
        public PersistPropertyData(PersistPropertyData original, AutomationComposite parent, CopyArguments args)
            : base(original, parent, args)
        {
            // Runs after the base copy constructor, which receives the same parent and copy
            // arguments.
            this.SetState(original);
        }

        /// <summary>
        /// クローン
        /// </summary>
        /// <param name="original">オリジナルオブジェクト</param>
        public PersistPropertyData(PersistPropertyData original)
            : base(original)
        {
            this.SetState(original);
        }

        /// <summary>
        /// デシリアライズ
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public PersistPropertyData(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Restores the two entries GetObjectData stored. The other fields keep their
            // initializer values, such as empty strings and Enabled set to true.
            this.mKey = info.GetString(PropertyNameKey);
            this.mValue = info.GetValue(PropertyNameValue, typeof(object));
        }

        /// <summary>
        /// デフォルトコンストラクタの終わり
        /// </summary>
    }
}
