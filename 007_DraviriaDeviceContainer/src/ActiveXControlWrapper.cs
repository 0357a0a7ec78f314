using System;
using System.Windows.Forms;
using Jigfdt.Fdt100;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// Hosts a COM ActiveX control of a DTM or a channel by its CLSID. The frame uses it only for
    /// COM objects (Marshal.IsComObject); managed controls go into ManagedActiveXControlWrapper.
    /// </summary>
    class ActiveXControlWrapper : AxHost, IDeviceActiveX
    {
        private IDtm comIDtm = null;
        private IFdtChannel comIFdtChannel = null;
        private bool closed;
        private string tmpInvokeId = string.Empty;
        private string tmpFunctionCall = string.Empty;
        private string help = string.Empty;
        private string iconPath = string.Empty;
        private ActivexFatalErrorHandler fatalErrorEvent;

        public ActiveXControlWrapper(string clsid)
            : base(clsid)
        {
        }

        public string InvokeId
        {
            get { return tmpInvokeId; }
        }

        public string Help
        {
            get { return help; }
            set { help = value; }
        }

        public string IconPath
        {
            get { return iconPath; }
            set { iconPath = value; }
        }

        public Control Ocx
        {
            get { return this; }
        }

        public ActivexFatalErrorHandler FatalErrorEvent
        {
            get { return fatalErrorEvent; }
            set { fatalErrorEvent = value; }
        }

        /// <summary>
        /// As in ManagedActiveXControlWrapper: the SetEnviroment overload that ran decides the
        /// interface, and a failure is reported through FatalErrorEvent.
        /// </summary>
        public bool ComInit()
        {
            bool result = false;
            if (comIDtm != null)
            {
                result = ((IDtmActiveXControl)GetOcx()).Init(tmpInvokeId, tmpFunctionCall, comIDtm);
            }
            if (comIFdtChannel != null)
            {
                result = ((IFdtChannelActiveXControl)GetOcx()).Init(tmpInvokeId, comIFdtChannel);
            }
            if (result == false)
            {
                fatalErrorEvent(tmpInvokeId);
                closed = true;
            }
            return result;
        }

        public bool ComPrepareToRelease()
        {
            bool result = true;
            if (closed == false)
            {
                closed = true;
                if (comIDtm != null)
                {
                    result = ((IDtmActiveXControl)GetOcx()).PrepareToRelease();
                }
                if (comIFdtChannel != null)
                {
                    result = ((IFdtChannelActiveXControl)GetOcx()).PrepareToRelease();
                }
            }
            return result;
        }

        internal void SetEnviroment(string invokeId, string functionCall, IDtm dtm)
        {
            comIDtm = dtm;
            tmpInvokeId = invokeId;
            tmpFunctionCall = functionCall;
        }

        internal void SetEnviroment(string invokeId, string functionCall, IFdtChannel chn)
        {
            comIFdtChannel = chn;
            tmpInvokeId = invokeId;
            tmpFunctionCall = functionCall;
        }
    }
}
