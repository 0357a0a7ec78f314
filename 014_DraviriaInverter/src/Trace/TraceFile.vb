Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Trace
    ''' <summary>
    ''' Saves the traced curves to a CSV file and reads them back (trace screen Save / Load). The
    ''' file holds a short header (graph title, sampling interval, analog and signal channel counts),
    ''' a column title row (time and each channel's legend) and one row per sample: the time and
    ''' the value of each channel, numbers in the invariant culture.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Friend Class TraceFile
        Private mFdtInterfaceImpl As FdtInterfaceImpl
        Private mDataAccess As DataAccess

        Public Sub New(ByVal fdtInterfaceImpl As FdtInterfaceImpl, ByVal dataAccess As DataAccess)
            mFdtInterfaceImpl = fdtInterfaceImpl
            mDataAccess = dataAccess
        End Sub

        ''' <summary>Writes the curves (x and y per plot index); False with err set when the file cannot be written.</summary>
        Public Function ExportTraceFile(ByVal fileName As String, ByVal setting As Data.Setting, _
                                        ByVal xData As Dictionary(Of Integer, Double()), ByVal yData As Dictionary(Of Integer, Double()), _
                                        ByRef err As String) As Boolean
            Try
                Dim inv As CultureInfo = CultureInfo.InvariantCulture
                Using sw As New StreamWriter(fileName, False, Encoding.UTF8)
                    sw.WriteLine("GraphName," & Quote(setting.MainFormSetting.GraphName))
                    sw.WriteLine("SamplingInterval," & setting.Sampling.Interval.ToString("R", inv))
                    sw.WriteLine("DataCount," & CInt(setting.Data.DataCount).ToString(inv))
                    sw.WriteLine("SignalCount," & CInt(setting.Signal.SignalCount).ToString(inv))
                    Dim titles As New List(Of String)
                    titles.Add("Time")
                    For i As Integer = 0 To CInt(setting.Data.DataCount) - 1
                        titles.Add(Quote(setting.Data.Channels(i).Legend))
                    Next
                    For i As Integer = 0 To CInt(setting.Signal.SignalCount) - 1
                        titles.Add(Quote(setting.Signal.Channels(i).Legend))
                    Next
                    sw.WriteLine(String.Join(",", titles.ToArray()))
                    Dim rows As Integer = If(yData.Count > 0, yData(0).Length, 0)
                    For r As Integer = 0 To rows - 1
                        Dim cells As New List(Of String)
                        cells.Add(If(xData.ContainsKey(0) AndAlso r < xData(0).Length, xData(0)(r), r * setting.Sampling.Interval).ToString("R", inv))
                        For p As Integer = 0 To yData.Count - 1
                            cells.Add(If(r < yData(p).Length, yData(p)(r).ToString("R", inv), ""))
                        Next
                        sw.WriteLine(String.Join(",", cells.ToArray()))
                    Next
                End Using
                Return True
            Catch ex As Exception
                err = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reads a file written by ExportTraceFile into the setting (title, sampling interval) and the
        ''' data: plotData per channel, extData per sample row (keyed 0, 1, ...). The channel counts
        ''' must be those of the present setting. False with message set otherwise.
        ''' </summary>
        Public Function ImportTraceFile(ByVal fileName As String, ByVal setting As Data.Setting, _
                                        ByRef plotData As Dictionary(Of Integer, Double()), ByRef extData As Dictionary(Of Integer, Double()), _
                                        ByRef message As String) As Boolean
            Dim inv As CultureInfo = CultureInfo.InvariantCulture
            Try
                Dim lines() As String = File.ReadAllLines(fileName, Encoding.UTF8)
                If lines.Length < 5 Then message = "header" : Return False
                Dim header As New Dictionary(Of String, String)
                For i As Integer = 0 To 3
                    Dim cells As List(Of String) = AnalyzeCsvText(lines(i), False)
                    If cells.Count < 2 Then message = "header" : Return False
                    header(cells(0)) = cells(1)
                Next
                Dim dataCount As Integer = Integer.Parse(header("DataCount"), inv)
                Dim signalCount As Integer = Integer.Parse(header("SignalCount"), inv)
                If dataCount <> CInt(setting.Data.DataCount) OrElse signalCount <> CInt(setting.Signal.SignalCount) Then
                    message = "channel count"
                    Return False
                End If
                Dim channels As Integer = dataCount + signalCount
                Dim columns As New List(Of List(Of Double))
                For c As Integer = 0 To channels - 1
                    columns.Add(New List(Of Double))
                Next
                extData = New Dictionary(Of Integer, Double())
                For r As Integer = 5 To lines.Length - 1
                    If lines(r).Trim().Length = 0 Then Continue For
                    Dim cells() As String = lines(r).Split(","c)
                    If cells.Length < channels + 1 Then message = "row " & (r + 1) : Return False
                    Dim row(channels - 1) As Double
                    For c As Integer = 0 To channels - 1
                        row(c) = Double.Parse(cells(c + 1), NumberStyles.Float, inv)
                        columns(c).Add(row(c))
                    Next
                    extData.Add(extData.Count, row)
                Next
                plotData = New Dictionary(Of Integer, Double())
                For c As Integer = 0 To channels - 1
                    plotData.Add(c, columns(c).ToArray())
                Next
                setting.MainFormSetting.GraphName = header("GraphName")
                setting.Sampling.Interval = Double.Parse(header("SamplingInterval"), NumberStyles.Float, inv)
                Return True
            Catch ex As Exception
                message = ex.Message
                Return False
            End Try
        End Function

        Private Shared Function Quote(ByVal text As String) As String
            Return """" & If(text, String.Empty).Replace("""", """""") & """"
        End Function
    End Class
End Namespace
