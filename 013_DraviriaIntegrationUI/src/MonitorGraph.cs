using System;
using System.Collections.Generic;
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
    public class MonitorGraph : UserControl, IEditorControl, IMonitorStartCommand, IMonitorStopCommand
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
            decimal min = 0, max = 0;
            foreach (IMonitorItem item in monitor.Items)
            {
                WaveformPlot plot = new WaveformPlot();
                plot.LineColor = item.DisplayColor;
                plot.DefaultIncrement = monitor.Interval / 1000.0;
                graph.Plots.Add(plot);
                min = Math.Min(min, item.MinValue);
                max = Math.Max(max, item.MaxValue);
            }
            SetRanges((double)min, max > min ? (double)max : (double)min + 10);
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

        private void SetRanges(double min, double max)
        {
            graph.YAxes[0].Range = new Range(min, max);
            graph.YAxes[0].MajorDivisions.Interval = (max - min) / 10;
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
            for (int i = 0; i < mMonitor.Items.Count; i++)
            {
                IDictionary<string, object> values;
                object value;
                double number;
                IMonitorItem item = mMonitor.Items[i];
                if (mProcessObserver.LastValues.TryGetValue(itemDeviceTags[i], out values) && values.TryGetValue(item.ParameterId, out value)
                    && value != null && double.TryParse(value.ToString(), out number))
                {
                    graph.Plots[i].PlotYAppend(number * (double)item.TransformCoefficient + (double)item.Offset, graph.Plots[i].DefaultIncrement);
                }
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
