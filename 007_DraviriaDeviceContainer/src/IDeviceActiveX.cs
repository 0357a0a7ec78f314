using System;
using System.Windows.Forms;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// Called by an ActiveX wrapper when the control cannot be initialised.
    /// </summary>
    public delegate void ActivexFatalErrorHandler(string invokeId);

    /// <summary>
    /// Called on the host's main form to show the function of a DTM that asked to open a control.
    /// </summary>
    public delegate void BrowseAxControlCallback(string systemTag, string functionId);

    /// <summary>
    /// A DTM or channel user interface (ActiveX control) as the host places it on a form.
    /// </summary>
    public interface IDeviceActiveX : IDisposable
    {
        string InvokeId { get; }

        string Name { get; set; }

        string Text { get; set; }

        string Help { get; set; }

        string IconPath { get; set; }

        Control Ocx { get; }

        IntPtr Handle { get; }

        ActivexFatalErrorHandler FatalErrorEvent { get; set; }

        bool ComInit();

        bool ComPrepareToRelease();
    }
}
