using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Draviria.Integration;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Microsoft.VisualBasic.FileIO;
using NationalInstruments.UI;
using NationalInstruments.UI.WindowsForms;
using Syritia.Components;
using Syritia.UIFramework;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// The plot-graph editor of a monitor: one line per monitor item, plotted from the data file it was imported
    /// from, or live while monitoring (Monitor > Start / Stop).
    /// </summary>
    public class MonitorGraph : UserControl, IEditorControl, IMonitorStartCommand, IMonitorStopCommand,
        IMonitorZoomInCommand, IMonitorZoomOutCommand, IMonitorGraphSettingsCommand, IMonitorExportCommand
    {
        private IMonitor mMonitor;
        private IEditorFrame mEditorFrame;
        private IProcessObserver mProcessObserver;
        private bool monitorStatus;
        private WaveformGraph graph = new WaveformGraph();
        private Timer cycleTimer = new Timer();
        private List<string> itemDeviceTags = new List<string>();

        public event EventHandler MonitorChanged;

        public MonitorGraph(IMonitor monitor, string fileName)
        {
            mMonitor = monitor;
            graph.Dock = DockStyle.Fill;
            graph.XAxes.Add(new XAxis());
            graph.YAxes.Add(new YAxis());
            graph.XAxes[0].MajorDivisions.GridVisible = graph.YAxes[0].MajorDivisions.GridVisible = true;
            foreach (IMonitorItem item in monitor.Items)
            {
                WaveformPlot plot = new WaveformPlot();
                plot.LineColor = item.DisplayColor;
                // The time axis counts milliseconds, as the monitor's interval and display span do.
                plot.DefaultIncrement = monitor.Interval;
                graph.Plots.Add(plot);
            }
            SetRanges();
            Controls.Add(graph);
            cycleTimer.Tick += cycleTimer_Tick;
            if (!string.IsNullOrEmpty(fileName))
            {
                PlotFile(fileName);
            }
        }

        public IMonitor Monitor
        {
            get { return mMonitor; }
        }

        public IEditorFrame EditorFrame
        {
            get { return mEditorFrame; }
            set
            {
                mEditorFrame = value;
                if (mEditorFrame != null)
                {
                    mEditorFrame.Caption = mMonitor.DisplayName;
                }
            }
        }

        /// <summary>Starts or stops monitoring.</summary>
        public bool MonitorStatus
        {
            get { return monitorStatus; }
            set
            {
                if (monitorStatus == value)
                {
                    return;
                }
                if (value)
                {
                    Start();
                }
                else
                {
                    Stop();
                }
                EventHandler listeners = MonitorChanged;
                if (listeners != null)
                {
                    listeners(this, EventArgs.Empty);
                }
            }
        }

        private void SetRanges()
        {
            decimal low = 0, high = 0;
            foreach (IMonitorItem item in mMonitor.Items)
            {
                low = Math.Min(low, item.MinValue);
                high = Math.Max(high, item.MaxValue);
            }
            double min = (double)low, max = high > low ? (double)high : (double)low + 10;
            graph.YAxes[0].Range = new Range(min, max);
            // Scale divisions (1 to 10 in Graph Settings); a new monitor's 0 keeps ten.
            graph.YAxes[0].MajorDivisions.Interval = (max - min) / (mMonitor.ScalePartitionNumber > 0 ? mMonitor.ScalePartitionNumber : 10);
            double span = Math.Max(1, mMonitor.DisplayTimeSpan);
            graph.XAxes[0].Range = new Range(0, span);
            graph.XAxes[0].MajorDivisions.Interval = span / 10;
        }

        /// <summary>Plots the data rows of a monitor data file: after the "Time1" header, a time and a value per item.</summary>
        private void PlotFile(string fileName)
        {
            using (TextFieldParser parser = new TextFieldParser(fileName, Encoding.Default))
            {
                parser.SetDelimiters(CultureInfo.CurrentCulture.TextInfo.ListSeparator);
                bool data = false;
                while (!parser.EndOfData)
                {
                    string[] fields = parser.ReadFields();
                    if (!data)
                    {
                        data = fields.Length > 0 && fields[0] == "Time1";
                        continue;
                    }
                    for (int i = 0; i < graph.Plots.Count && 2 * i + 1 < fields.Length; i++)
                    {
                        double value;
                        if (double.TryParse(fields[2 * i + 1], out value))
                        {
                            graph.Plots[i].PlotYAppend(value, graph.Plots[i].DefaultIncrement);
                        }
                    }
                }
            }
        }

        private void Start()
        {
            IServiceProvider services = (IServiceProvider)mEditorFrame;
            IConfiguration configuration = (IConfiguration)services.GetService(typeof(IConfiguration));
            IMonitorManager monitorManager = (IMonitorManager)services.GetService(typeof(IMonitorManager));
            Dictionary<string, ICollection<string>> request = new Dictionary<string, ICollection<string>>();
            itemDeviceTags.Clear();
            foreach (IMonitorItem item in mMonitor.Items)
            {
                IDevice device = configuration.GetDeviceByName(item.DeviceName);
                if (!device.IsConnecting)
                {
                    configuration.Connect(device);
                }
                itemDeviceTags.Add(device.SystemTag);
                if (!request.ContainsKey(device.SystemTag))
                {
                    request.Add(device.SystemTag, new List<string>());
                }
                request[device.SystemTag].Add(item.ParameterId);
            }
            mProcessObserver = monitorManager.GetProcessObserver(this);
            graph.ClearData();
            SetRanges();
            if (mProcessObserver.StartObserving(request, mMonitor.Interval))
            {
                cycleTimer.Interval = Math.Max(1, mMonitor.Interval);
                cycleTimer.Start();
                monitorStatus = true;
            }
        }

        private void Stop()
        {
            cycleTimer.Stop();
            if (mProcessObserver != null)
            {
                mProcessObserver.StopObseving();
                mProcessObserver.Release();
                mProcessObserver = null;
            }
            monitorStatus = false;
        }

        private void cycleTimer_Tick(object sender, EventArgs e)
        {
            // The measurement records hold each value as a number (a menu value as its index); LastValues holds
            // the display form (a menu value as its text).
            IDictionary<string, IList<IMeasurementRecord>> records = mProcessObserver.Records;
            for (int i = 0; i < mMonitor.Items.Count; i++)
            {
                IList<IMeasurementRecord> values;
                object value;
                double number;
                IMonitorItem item = mMonitor.Items[i];
                if (records.TryGetValue(itemDeviceTags[i], out values) && values.Count > 0 && values[values.Count - 1].ProcessValue.TryGetValue(item.ParameterId, out value)
                    && value != null && double.TryParse(value.ToString(), out number))
                {
                    graph.Plots[i].PlotYAppend(number * (double)item.TransformCoefficient + (double)item.Offset, graph.Plots[i].DefaultIncrement);
                }
            }
            FollowNewest();
        }

        private void FollowNewest()
        {
            // The time axis follows the newest value with its span (the display time), as a strip chart does.
            Range range = graph.XAxes[0].Range;
            double newest = 0;
            foreach (WaveformPlot plot in graph.Plots)
            {
                double[] xs = plot.GetXData();
                newest = xs.Length > 0 ? Math.Max(newest, xs[xs.Length - 1]) : newest;
            }
            if (newest > range.Maximum)
            {
                graph.XAxes[0].Range = new Range(newest - (range.Maximum - range.Minimum), newest);
            }
        }

        CommandStates IMonitorStartCommand.GetCommandState()
        {
            return monitorStatus || mMonitor.Items.Count == 0 ? CommandStates.Disabled : CommandStates.Enabled;
        }

        void IMonitorStartCommand.Execute()
        {
            MonitorStatus = true;
        }

        CommandStates IMonitorStopCommand.GetCommandState()
        {
            return monitorStatus ? CommandStates.Enabled : CommandStates.Disabled;
        }

        void IMonitorStopCommand.Execute()
        {
            MonitorStatus = false;
        }

        CommandStates IMonitorZoomInCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        void IMonitorZoomInCommand.Execute()
        {
            Zoom(0.5);
        }

        CommandStates IMonitorZoomOutCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        void IMonitorZoomOutCommand.Execute()
        {
            Zoom(2);
        }

        /// <summary>Shows factor times the span of the time axis, from its start.</summary>
        private void Zoom(double factor)
        {
            Range range = graph.XAxes[0].Range;
            double span = (range.Maximum - range.Minimum) * factor;
            graph.XAxes[0].Range = new Range(range.Minimum, range.Minimum + span);
            graph.XAxes[0].MajorDivisions.Interval = span / 10;
        }

        CommandStates IMonitorGraphSettingsCommand.GetCommandState()
        {
            return CommandStates.Enabled;
        }

        void IMonitorGraphSettingsCommand.Execute()
        {
            using (MonitorGraphSet dialog = new MonitorGraphSet((IServiceProvider)mEditorFrame, mMonitor))
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    for (int i = 0; i < graph.Plots.Count; i++)
                    {
                        graph.Plots[i].LineColor = mMonitor.Items[i].DisplayColor;
                    }
                    SetRanges();
                    FollowNewest();
                }
            }
        }

        CommandStates IMonitorExportCommand.GetCommandState()
        {
            return monitorStatus || graph.Plots.Count == 0 || graph.Plots[0].GetXData().Length == 0 ? CommandStates.Disabled : CommandStates.Enabled;
        }

        /// <summary>
        /// Writes the plotted data in the form that Monitor > Import reads (FileVer20110: the monitor's settings and
        /// items, then a time and a value column per item).
        /// </summary>
        void IMonitorExportCommand.Execute()
        {
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                dialog.Filter = Properties.Strings.MonitorFileFilter;
                if (dialog.ShowDialog(this) != DialogResult.OK)
                {
                    return;
                }
                string separator = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
                Func<string, string> quoted = text => "\"" + text.Replace("\"", "\"\"") + "\"";
                int rows = 0;
                foreach (WaveformPlot plot in graph.Plots)
                {
                    rows = Math.Max(rows, plot.GetYData().Length);
                }
                using (StreamWriter writer = new StreamWriter(dialog.FileName, false, Encoding.Default))
                {
                    writer.WriteLine("FileVer20110");
                    writer.WriteLine(string.Join(separator, "Title", quoted(mMonitor.DisplayName)));
                    writer.WriteLine(string.Join(separator, "CycleTimeSetting", mMonitor.Interval.ToString(CultureInfo.CurrentCulture)));
                    writer.WriteLine(string.Join(separator, "DataRowCount", rows.ToString(CultureInfo.CurrentCulture)));
                    writer.WriteLine(string.Join(separator, "MonitorItemCount", mMonitor.Items.Count.ToString(CultureInfo.CurrentCulture)));
                    List<string> header = new List<string>();
                    foreach (IMonitorItem item in mMonitor.Items)
                    {
                        Color color = item.DisplayColor;
                        writer.WriteLine(string.Join(separator, "Item", quoted(item.DeviceName), item.ParameterId, item.DisplayUnit,
                            item.TransformCoefficient.ToString(CultureInfo.CurrentCulture), item.MinValue.ToString(CultureInfo.CurrentCulture),
                            item.MaxValue.ToString(CultureInfo.CurrentCulture),
                            quoted(string.Join(separator, color.A, color.R, color.G, color.B)), item.Offset.ToString(CultureInfo.CurrentCulture)));
                        header.Add("Time" + (header.Count / 2 + 1));
                        header.Add(item.ParameterId);
                    }
                    writer.WriteLine(string.Join(separator, header.ToArray()));
                    for (int row = 0; row < rows; row++)
                    {
                        List<string> fields = new List<string>();
                        foreach (WaveformPlot plot in graph.Plots)
                        {
                            double[] xs = plot.GetXData(), ys = plot.GetYData();
                            fields.Add(row < xs.Length ? xs[row].ToString(CultureInfo.CurrentCulture) : string.Empty);
                            fields.Add(row < ys.Length ? ys[row].ToString(CultureInfo.CurrentCulture) : string.Empty);
                        }
                        writer.WriteLine(string.Join(separator, fields.ToArray()));
                    }
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                Stop();
                cycleTimer.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
