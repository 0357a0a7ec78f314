' Partial declaration of the DriveInstruct edit control that disposes its designer component
' container and holds tab-page and initialization state fields.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Wizard.Forms

<System.Runtime.InteropServices.ComVisible(False)>
Partial Public Class DriveInstruct
    Inherits BaseEditControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose, not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so base disposal still runs if disposing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

#Region " IModule member variables "

    Private meEnumTabPage As EnumTabPage
    Private mbInitialized As Boolean

#End Region

#Region " Control member variables "

#End Region

#Region " IModule property "

#End Region

End Class
End Namespace
