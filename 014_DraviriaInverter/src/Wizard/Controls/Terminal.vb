' A non-focusable user control that shows a terminal's number and its symbol in two labels, lblNo
' and lblValue. Its two string properties read and write those labels' text directly, with no
' other state.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Wizard.Controls

    ''' <summary>
    '''     Terminalを定義するクラスです。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Terminal
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        '''     Terminalコントロールのインスタンスを生成します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' TabStop and the Selectable style are cleared so the terminal can never take keyboard
            ' focus.
            Me.InitializeComponent()
            Me.TabStop = False
            Me.SetStyle(ControlStyles.Selectable, False)
        End Sub

        ''' <summary>
        '''     端子Noのテキストを取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <Description("端子Noを示します。"), _
         Category("表示"), _
         DefaultValue("")> _
        Public Property NoText() As String
            Get
                Return Me.lblNo.Text
            End Get
            Set(ByVal value As String)
                Me.lblNo.Text = value
            End Set
        End Property

        ''' <summary>
        '''     端子記号のテキストを取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <Description("端子記号を示します。"), _
         Category("表示"), _
         DefaultValue("")> _
        Public Property ValueText() As String
            Get
                Return Me.lblValue.Text
            End Get
            Set(ByVal value As String)
                Me.lblValue.Text = value
            End Set
        End Property
    End Class
End Namespace
