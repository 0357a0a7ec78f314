Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Resources
Imports Draviria.DeviceSchema.FDT

<ComVisible(False)> _
Public NotInheritable Class AboutBox
    Implements IItgApplication

#Region " mFdtInterfaceImpl "
    ''' <summary>
    ''' Parent passed to the constructor; the Load handler reads its Culture, so this must be set
    ''' before the form is shown.
    ''' </summary>
    Private mFdtInterfaceImpl As CommMainImpl
#End Region

    '----------------------------------------------------------------------
    '
    ' Member-Variables
    '
    '----------------------------------------------------------------------

#Region " mInvokeId "
    ''' <summary>
    ''' Kept only for the IItgApplication InvokeId property; nothing in this class reads it.
    ''' </summary>
    Private mInvokeId As String
#End Region

#Region " mFunctionId "
    ''' <summary>
    ''' Kept only for the IItgApplication FunctionId property; nothing in this class reads it.
    ''' </summary>
    Private mFunctionId As Integer
#End Region

    '----------------------------------------------------------------------
    '
    ' Constructor
    '
    '----------------------------------------------------------------------

#Region " AboutBox(parent) "
    ''' <summary>
    ''' ダイアログを生成します。
    ''' </summary>
    ''' <param name="parent">CommMain object</param>
    Public Sub New(ByVal parent As CommMainImpl)
        ' The parent is stored before InitializeComponent, so it is already set by the time any
        ' Load event can fire.
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        mFdtInterfaceImpl = parent
        InitializeComponent()

    End Sub
#End Region

    '----------------------------------------------------------------------
    '
    ' Events
    '
    '----------------------------------------------------------------------

#Region " AboutBox_Load "
    ''' <summary>
    ''' ダイアログが読み込まれるイベントです。
    ''' </summary>
    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim asm As [Assembly] = System.Reflection.Assembly.GetExecutingAssembly()

        ' Switches the application UI culture to the parent's IETF tag before the resource lookups
        ' below, so VersionTitle and Description come from the matching localized resource set;
        ' for example, a tag of "ja-JP" selects the Japanese strings.
        My.Application.ChangeUICulture(mFdtInterfaceImpl.Culture.IetfLanguageTag)

        Dim AssemblyTitle As AssemblyTitleAttribute
        ' TryCast yields Nothing when the attribute is absent, and the next line reads .Title from
        ' it, so the assembly must declare an AssemblyTitle.
        AssemblyTitle = TryCast(Attribute.GetCustomAttribute(asm, GetType(AssemblyTitleAttribute)), AssemblyTitleAttribute)
        Me.Text = String.Format(My.Resources.Strings.VersionTitle, AssemblyTitle.Title)

        ' The icon file is loaded from the install path; Using disposes the Icon once ToBitmap has
        ' produced a separate Bitmap, so the picture box keeps a usable image.
        Using ico As New System.Drawing.Icon(SharedResource.installPath + "InverterOperatorComm.ico")

            LogoPictureBox.Image = ico.ToBitmap()
        End Using

        Dim AssemblyProduct As AssemblyProductAttribute = TryCast(Attribute.GetCustomAttribute(asm, GetType(AssemblyProductAttribute)), AssemblyProductAttribute)
        LabelProductName.Text = AssemblyProduct.Product
        LabelVersion.Text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString()
        Dim AssemblyCopyright As AssemblyCopyrightAttribute = TryCast(Attribute.GetCustomAttribute(asm, GetType(AssemblyCopyrightAttribute)), AssemblyCopyrightAttribute)
        LabelCopyright.Text = AssemblyCopyright.Copyright

        Dim AssemblyCompany As AssemblyCompanyAttribute = TryCast(Attribute.GetCustomAttribute(asm, GetType(AssemblyCompanyAttribute)), AssemblyCompanyAttribute)
        LabelCompanyName.Text = AssemblyCompany.Company

        Dim AssemblyDescription As AssemblyDescriptionAttribute = TryCast(Attribute.GetCustomAttribute(asm, GetType(AssemblyDescriptionAttribute)), AssemblyDescriptionAttribute)
        ' The assembly description is placed into the localized Description template rather than
        ' shown as it stands.
        TextBoxDescription.Text = String.Format(My.Resources.Strings.Description, AssemblyDescription.Description)
    End Sub
#End Region

#Region " OKButton_Click "
    ''' <summary>
    ''' okボタンが押されたときの処理です。
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
#End Region

    '----------------------------------------------------------------------
    '
    ' Public-Methods
    '
    '----------------------------------------------------------------------

#Region " RequestToClose "
    ''' <summary>
    ''' ダイアログを閉じます。
    ''' </summary>
    ''' <returns>処理結果 true:成功、false:失敗</returns>
    Public Function RequestToClose() As Boolean Implements IItgApplication.RequestToClose
        Dim ret As Boolean = False

        ' A form must be closed on the thread that created it; from any other thread, Invoke
        ' marshals Close to that thread and waits for it to finish.
        If (Me.InvokeRequired) Then
            Me.Invoke(New MethodInvoker(AddressOf Me.Close))
        Else
            Me.Close()
        End If
        ' True is returned whenever Close finishes without an exception; no path in this method
        ' returns False.
        ret = True
        Return ret
    End Function
#End Region

#Region " FunctionId "
    ''' <summary>
    ''' アプリケーション機能ID
    ''' </summary>
    ''' <value>1:ABOUT_BOX_REQUEST</value>
    ''' <returns>int</returns>
    Public Property FunctionId() As Integer Implements IItgApplication.FunctionId
        Get
            Return mFunctionId
        End Get
        Set(ByVal value As Integer)
            mFunctionId = value
        End Set
    End Property
#End Region

#Region " InvokeId "
    ''' <summary>
    ''' 呼び出しID
    ''' </summary>
    Public Property InvokeId() As String Implements IItgApplication.InvokeId
        Get
            Return mInvokeId
        End Get
        Set(ByVal value As String)
            mInvokeId = value
        End Set
    End Property
#End Region
End Class
