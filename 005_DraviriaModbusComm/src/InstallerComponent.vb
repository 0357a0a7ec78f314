' Hooks into setup through RunInstaller. Each override runs the base step and shows any
' exception's message in a message box instead of letting it propagate.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Configuration.Install

<RunInstaller(True)> _
Public Class InstallerComponent
    Inherits Installer

    Public Overrides Sub Install(ByVal savedState As IDictionary)
        Try
            ' Because the exception is caught here, setup does not see the step as failed.
            MyBase.Install(savedState)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub 'Install

    Public Overrides Sub Commit(ByVal savedState As IDictionary)
        Try
            MyBase.Commit(savedState)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub 'Commit

    Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
        Try
            MyBase.Uninstall(savedState)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub 'Uninstall
End Class
