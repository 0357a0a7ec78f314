/*
 * Wraps a control object that is not a COM object so it can be driven through IDeviceActiveX, as
 * ChannelProxy does when the created object fails Marshal.IsComObject. The object is cast to
 * Control for its name, handle and hosting, and to IDtmActiveXControl or IFdtChannelActiveXControl
 * for init and release. SetEnviroment must run before ComInit, since it stores the invoke id,
 * function-call XML and the DTM or channel that decides which Init is called. The closed flag lets
 * PrepareToRelease reach the control at most once, and Dispose drops every reference.
 */
using System;
using System.Windows.Forms;
using Jigfdt.Fdt100;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// Wraps a managed ActiveX control instance.
    /// </summary>
    class ManagedActiveXControlWrapper : IDeviceActiveX, IDisposable
    {
        #region private variables
        /// <summary>
        /// Kept as object; each member casts it to the type it needs, so a control lacking that
        /// type throws InvalidCastException only when that member is used.
        /// </summary>
        private object _ocx;//The reference to the activeX control instance
        private IDtm comIDtm = null;
        private IFdtChannel comIFdtChannel = null;
        /// <summary>
        /// Set when Init fails or release begins; once set, ComPrepareToRelease returns true
        /// without calling the control.
        /// </summary>
        private bool closed;
        private string tmpInvokeId = string.Empty;
        private string tmpFunctionCall = string.Empty;

        private string text = string.Empty;
        private string help = string.Empty;
        private string iconPath = string.Empty;

        //define some delegates for event handling to external environment
        private ActivexFatalErrorHandler fatalErrorEvent;
        #endregion
        #region public methods

        /// <summary>
        /// the constructor
        /// </summary>
        public ManagedActiveXControlWrapper(object axc)
        {
            _ocx = axc;
        }

        #endregion
        #region public properties

        /// <summary>
        /// get this active X control's invoke id (read only)
        /// </summary>
        public string InvokeId
        {
            get { return tmpInvokeId; }
        }

        /// <summary>
        /// get/set the name of activeX control
        /// </summary>
        public string Name
        {
            get { return ((Control)_ocx).Name; }
            set { ((Control)_ocx).Name = value; }
        }

        public String Text
        {
            get { return text; }
            set { text = value; }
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
            get { return (Control)_ocx; }
        }

        public IntPtr Handle
        {
            get { return ((Control)_ocx).Handle; }
        }

        /// <summary>
        /// get the fatalErrorEvent
        /// </summary>
        public ActivexFatalErrorHandler FatalErrorEvent
        {
            get { return fatalErrorEvent; }
            set { fatalErrorEvent = value; }
        }

        #endregion

        #region private methods

        public bool ComInit()
        {
            bool result = false;

            // If both a DTM and a channel were set, both Init calls run and the channel's result
            // replaces the DTM's.
            if (comIDtm != null)
            {
                IDtmActiveXControl actx = (IDtmActiveXControl)_ocx;
                result = actx.Init(tmpInvokeId, tmpFunctionCall, comIDtm);
            }

            if (comIFdtChannel != null)
            {
                IFdtChannelActiveXControl actx = (IFdtChannelActiveXControl)_ocx;
                result = actx.Init(tmpInvokeId, comIFdtChannel);
            }

            // result stays false when no environment was set, so calling ComInit before
            // SetEnviroment is also reported as fatal; FatalErrorEvent is invoked directly and
            // must be assigned by then.
            if (result == false)//call back to external device container 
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
                // Marked closed before PrepareToRelease so a repeated call, or one after a failed
                // init, skips the control.
                closed = true;
                if (comIDtm != null)
                {
                    IDtmActiveXControl actx = (IDtmActiveXControl)_ocx;
                    result = actx.PrepareToRelease();
                }

                if (comIFdtChannel != null)
                {
                    IFdtChannelActiveXControl actx = (IFdtChannelActiveXControl)_ocx;
                    result = actx.PrepareToRelease();
                }
            }
            return result;
        }


       /// <summary>
       /// One overload per host kind; ChannelProxy uses the IFdtChannel overload, so ComInit takes
       /// the channel branch.
       /// </summary>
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

        #endregion

        #region IDisposable
        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// ChannelProxy calls this when the control reports it has closed, then removes it from its
        /// table; afterwards Name, Ocx and Handle cannot be used.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                tmpInvokeId = null;
                tmpFunctionCall = null;
                text = null;
                help = null;
                iconPath = null;
                comIDtm = null;
                comIFdtChannel = null;

                if (_ocx != null)
                {
                    _ocx = null;
                }
            }
        }
        #endregion
    }
}
