' Loads XML template files from the XmlTemplate folder under SharedResource.installPath and swaps
' the install-path placeholders before returning the text. GetInstallPath builds a folder path
' from a COM registration's CodeBase value.
Imports System.IO

<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class DocTemplate

#Region "Shared Method"
    Friend Shared Function ReadXmlTextFile(ByVal fname As String) As String
        Dim sr As StreamReader
        ' installPath is joined directly, so it must already end with a backslash.
        sr = New StreamReader(SharedResource.installPath & "XmlTemplate\" & fname)

        'テンプレートファイルを読み込む
        Dim result As String
        result = sr.ReadToEnd()
        sr.Close()

        'キーワードの置き換え
        ExchangeKeyword(result)

        Return result
    End Function
    Private Shared Sub ExchangeKeyword(ByRef xmlText As String)
        '@InstallFolder@ をホームディレクトリに書き換える
        xmlText = xmlText.Replace("@InstallFolder@", SharedResource.installPath)

        '@URLInstallPath@ をWEBサーバー用のインストールパスに書き換える
        Dim urlInstallPath As String
        ' Example: "C:\App\" becomes "C:/App/" for the URL placeholder.
        urlInstallPath = SharedResource.installPath.Replace("\", "/")
        xmlText = xmlText.Replace("@URLInstallPath@", urlInstallPath)
    End Sub

    Friend Shared Function GetInstallPath() As String
        Dim retVal As String
        retVal = Nothing

        ' Any failure, such as a missing key leaving regKey Nothing, is swallowed and Nothing is
        ' returned.
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            Const cCodeBaseKey As String = "CLSID\{0CDE68EA-9A23-3A32-8406-25491B217319}\InprocServer32"
            regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(cCodeBaseKey)

            Dim subPath As Object = regKey.GetValue("CodeBase")
            If subPath IsNot Nothing Then
                Dim path As String = subPath.ToString()
                Const cRemoveDllKey As String = "/"
                Dim len As Integer = path.LastIndexOf(cRemoveDllKey)
                path = path.Substring(0, len + 1)
                path = path.Replace("file:///", "")
                path = path.Replace("/", "\")
                retVal = path
            End If

            regKey.Close()

        Catch ex As Exception
        End Try

        Return retVal
    End Function

#End Region

End Class
