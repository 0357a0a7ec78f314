Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>The stand-in drive (bin/DriveSim.exe) run for one test; Dispose ends it and its pseudo-terminals.</summary>
Public NotInheritable Class DriveSimProcess
    Implements IDisposable

    Private ReadOnly mProcess As Process

    ''' <summary>The repository root, four folders above the test's bin/Debug.</summary>
    Public Shared ReadOnly Property RepoRoot As String
        Get
            Return Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."))
        End Get
    End Property

    ''' <summary>Starts it with the options given (--tcp, --rtu, --operator ...) and the WJ200 registers; waits until it is ready.</summary>
    Public Sub New(ParamArray options As String())
        Dim exe As String = Path.Combine(RepoRoot, "bin", "DriveSim.exe")
        Dim data As String = Path.Combine(RepoRoot, "014_DraviriaInverter", "src", "Data")
        Dim start As New ProcessStartInfo("mono", """" & exe & """ --data """ & data & """ " & String.Join(" ", options)) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        mProcess = Process.Start(start)
        Dim line As String = mProcess.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.StartsWith("ready") Then
            Dispose()
            Throw New InvalidOperationException("DriveSim did not start: " & line)
        End If
    End Sub

    ''' <summary>One control line (set, get, silent, badcheck); returns its first answer line.</summary>
    Public Function Command(line As String) As String
        mProcess.StandardInput.WriteLine(line)
        mProcess.StandardInput.Flush()
        Return mProcess.StandardOutput.ReadLine()
    End Function

    ''' <summary>A loopback TCP port free at the moment.</summary>
    Public Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = DirectCast(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            mProcess.StandardInput.WriteLine("quit")
            mProcess.StandardInput.Flush()
        Catch ex As IOException
        End Try
        If Not mProcess.WaitForExit(5000) Then mProcess.Kill()
        mProcess.Dispose()
    End Sub
End Class
