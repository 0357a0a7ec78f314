''' <summary>
''' RunInstaller(True) lets installer tools such as InstallUtil pick up this class. Install calls
''' the base Installer and shows any exception in a message box instead of rethrowing it. Commit and
''' Uninstall have empty bodies, so those phases do nothing here.
''' </summary>
<ComponentModel.RunInstaller(True)> <Runtime.InteropServices.ComVisible(False)> Public Class InstallerComponent
    Inherits System.Configuration.Install.Installer

    Public Overloads Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
        Try
            MyBase.Install(savedState)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public Overloads Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        Try
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Public Overloads Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        Try
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


End Class
