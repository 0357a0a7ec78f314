Imports System.IO

''' <summary>
''' Reads the XML templates of the DTM from installPath\XmlTemplate (the same helper as the
''' communication DTMs' DocTemplate, part 005).
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class DocTemplate

    ''' <summary>
    ''' Reads a template and fills in @InstallFolder@ and @URLInstallPath@.
    ''' </summary>
    Friend Shared Function ReadXmlTextFile(ByVal fname As String) As String
        Dim result As String
        Using sr As New StreamReader(SharedResource.installPath & "XmlTemplate\" & fname)
            result = sr.ReadToEnd()
        End Using
        result = result.Replace("@InstallFolder@", SharedResource.installPath)
        result = result.Replace("@URLInstallPath@", SharedResource.installPath.Replace("\\", "/"))
        Return result
    End Function

End Class
