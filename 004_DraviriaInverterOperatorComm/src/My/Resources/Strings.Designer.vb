Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")>  _
    Friend Class Strings
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Strings", GetType(Strings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 動作が正常に行われました。.
        '''</summary>
        Friend Shared ReadOnly Property COMNoError() As String
            Get
                Return ResourceManager.GetString("COMNoError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 説明.
        '''</summary>
        Friend Shared ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 情報.
        '''</summary>
        Friend Shared ReadOnly Property DeviceInformation() As String
            Get
                Return ResourceManager.GetString("DeviceInformation", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to インバータパラメータが正しく設定されているか確認します。
        '''.
        '''</summary>
        Friend Shared ReadOnly Property FuncCommParameterizeHelp() As String
            Get
                Return ResourceManager.GetString("FuncCommParameterizeHelp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to インバータパラメータの確認(コンポーネント).
        '''</summary>
        Friend Shared ReadOnly Property FuncCommParameterizeTitle() As String
            Get
                Return ResourceManager.GetString("FuncCommParameterizeTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to このコンポーネントの操作ができます。.
        '''</summary>
        Friend Shared ReadOnly Property FuncMenuHelp() As String
            Get
                Return ResourceManager.GetString("FuncMenuHelp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to オプション.
        '''</summary>
        Friend Shared ReadOnly Property FuncMenuInvOption() As String
            Get
                Return ResourceManager.GetString("FuncMenuInvOption", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to コンポーネント バーション情報.
        '''</summary>
        Friend Shared ReadOnly Property FuncMenuVersion() As String
            Get
                Return ResourceManager.GetString("FuncMenuVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to 使用できる COM ポートがありません.
        '''</summary>
        Friend Shared ReadOnly Property NoAvailableCOMports() As String
            Get
                Return ResourceManager.GetString("NoAvailableCOMports", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to スキャン処理は現在実行できません.
        '''</summary>
        Friend Shared ReadOnly Property ScanRequestNotAvailable() As String
            Get
                Return ResourceManager.GetString("ScanRequestNotAvailable", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to ver.
        '''</summary>
        Friend Shared ReadOnly Property VersionTitle() As String
            Get
                Return ResourceManager.GetString("VersionTitle", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
