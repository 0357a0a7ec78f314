' Shows an About dialog whose caption, labels and description come from the executing assembly's
' attributes and version, with a logo loaded from an icon file under SharedResource.installPath.
' The UI culture is captured when the form is constructed and reapplied on Load, so resource text
' follows it. Through IApplication the form stores a function id and an invoke id for its caller.
' RequestToClose lets any thread close it by marshalling Close onto the form's own thread.
Imports System.Reflection
Imports System.Globalization
Imports System.Threading

Public NotInheritable Class AboutBox
    Implements IApplication

#Region "Variables"
    Private mFdtInterfaceImpl As CommMainImpl
    Private mInvokeId As String

    Private mFunctionId As Integer
    ''' <summary>
    ''' UI culture of the application at construction time; AboutBox_Load makes it the current UI
    ''' culture before reading My.Resources.
    ''' </summary>
    Private mUiCulture As CultureInfo

#End Region

#Region "Constructors"

    Public Sub New(ByVal parent As CommMainImpl)

        mFdtInterfaceImpl = parent
        mUiCulture = My.Application.UICulture

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region "Other methods"
    Private Sub AboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the UI culture on the thread running Load, so My.Resources.VersionTitle below is
        ' looked up in the culture captured by the constructor.
        My.Application.ChangeUICulture(mUiCulture.Name)

        Dim ApplicationTitle As String = String.Empty
        Dim ProductName As String = String.Empty
        Dim Version As String = String.Empty
        Dim Copyright As String = String.Empty
        Dim Company As String = String.Empty
        Dim Description As String = String.Empty

        Dim _assembly As Assembly = Assembly.GetExecutingAssembly()
        Dim attributes() As Object

        ' Set Titles
        attributes = _assembly.GetCustomAttributes(GetType(AssemblyTitleAttribute), _
            False)
        ' Each attribute is optional; when it is absent the array length is 0 and the matching
        ' label shows an empty string.
        If (attributes.Length > 0) Then
            ApplicationTitle = CType(attributes(0), AssemblyTitleAttribute).Title
        End If
        ' Set product name
        attributes = _assembly.GetCustomAttributes(GetType(AssemblyProductAttribute), _
                                                   False)
        If (attributes.Length > 0) Then
            ProductName = CType(attributes(0), AssemblyProductAttribute).Product
        End If

        ' Set product version
        Dim an As AssemblyName = _assembly.GetName
        Version = an.Version.ToString

        ' Set copyright
        attributes = _assembly.GetCustomAttributes(GetType(AssemblyCopyrightAttribute), False)
        If (attributes.Length > 0) Then
            Copyright = CType(attributes(0), AssemblyCopyrightAttribute).Copyright
        End If

        ' Set company copyright
        attributes = _assembly.GetCustomAttributes(GetType(AssemblyCompanyAttribute), False)
        If (attributes.Length > 0) Then
            Company = CType(attributes(0), AssemblyCompanyAttribute).Company
        End If

        ' Set description copyright
        attributes = _assembly.GetCustomAttributes(GetType(AssemblyDescriptionAttribute), False)
        If (attributes.Length > 0) Then
            Description = CType(attributes(0), AssemblyDescriptionAttribute).Description
        End If

        Dim sIcon As System.Drawing.Icon
        ' If the icon file cannot be opened, the constructor throws, and the caption and labels
        ' below stay unset.
        sIcon = New System.Drawing.Icon(SharedResource.installPath & "\\icon\\ModbusUSB.ico")
        ' ToBitmap produces a separate Bitmap, so the icon can be disposed on the next line while
        ' the picture box keeps its image.
        LogoPictureBox.Image = sIcon.ToBitmap
        sIcon.Dispose()

        Me.Text = String.Format(My.Resources.VersionTitle, ApplicationTitle)
        Me.LabelProductName.Text = ProductName
        Me.LabelVersion.Text = Version
        Me.LabelCopyright.Text = Copyright
        Me.LabelCompanyName.Text = Company
        Me.TextBoxDescription.Text = Description
    End Sub
#End Region

#Region "Events"
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
#End Region

#Region "Application interface"


    Public Property FunctionId As Integer Implements IApplication.FunctionId
        Set(ByVal Value As Integer)
            mFunctionId = Value
        End Set
        Get
            Return mFunctionId
        End Get
    End Property

    Public Property InvokeId As String Implements IApplication.InvokeId
        Set(ByVal Value As String)
            mInvokeId = Value
        End Set
        Get
            Return mInvokeId
        End Get
    End Property

    Public Function RequestToClose() As Boolean Implements IApplication.RequestToClose
        Dim returnValue = False

        ' When called off the UI thread, Invoke runs Close synchronously on the form's thread, so
        ' the form has closed before this returns; the result is True in both branches.
        If (Me.InvokeRequired) Then
            Dim method As New MethodInvoker(AddressOf Me.Close)
            ' Execute the method on the main thread.
            Invoke(method)
        Else
            Me.Close()
        End If

        returnValue = True

        Return returnValue
    End Function
#End Region

End Class
