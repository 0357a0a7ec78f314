using System;
using System.IO;
using System.Runtime.InteropServices;
using Draviria.DeviceSchema;
using Jigfdt.COMInterop;
using Jigfdt.Fdt100;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// The rest of DtmProxy: the DTM's init from the frame's init document, its private data
    /// (IPersistStreamInit over a MemoryStream) and the list of its channels.
    /// </summary>
    public partial class DtmProxy
    {
        /// <summary>
        /// Gives a new DTM its device type (IDtm.InitNew; a loaded DTM has it from its private
        /// data), then reads its parameters, channels, functions and the list of its online items
        /// (the monitors choose from it; a DTM tells only its later changes).
        /// </summary>
        internal void Init(string initXml)
        {
            DTMInitSchema init = new DTMInitSchema();
            init.Deserialize(initXml);
            this.name = init.Items.DtmDeviceType[0].VersionInformation[0].name;
            if (this.stateMachine == "new enabled")
            {
                if (!this.comIDtm.InitNew(initXml))
                {
                    throw new InvalidOperationException(Draviria.DeviceContainer.Properties.Resources.IncorrectBehaviorText);
                }
                this.isPrivateDataDirty = true;
            }
            this.GetParams();
            this.stateMachine = "running";
            this.GetChannels();
            this.GetFunctions();
            this.GetOnlineParamsList();
        }

        /// <summary>
        /// Keys each channel of the DTM (IDtmChannel) by its tag, the 2nd segment of its path.
        /// </summary>
        private void GetChannels()
        {
            this.dtmChannels.Clear();
            if (this.comIDtm is IDtmChannel)
            {
                foreach (IFdtChannel channel in ((IDtmChannel)this.comIDtm).GetChannels())
                {
                    ChannelProxy proxy = new ChannelProxy(channel);
                    this.dtmChannels.Add(proxy.ChannelTag, proxy);
                }
            }
        }

        /// <summary>
        /// Hands the private data given to SetupEnvironment to the DTM.
        /// </summary>
        private void PersistLoad()
        {
            if (this.comIDtm is UCOMIPersistStreamInit)
            {
                MemoryStream stream = (MemoryStream)this.dtmPrivateData;
                stream.Position = 0;
                ((UCOMIPersistStreamInit)this.comIDtm).Load(new StreamOnMemory(stream));
                return;
            }
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Warning, 3, this.name + " unable IPersistXXX");
        }

        /// <summary>
        /// Takes the DTM's private data into a new MemoryStream (DtmPrivateData).
        /// </summary>
        private void PersistSave()
        {
            if (this.comIDtm is UCOMIPersistStreamInit)
            {
                MemoryStream stream = new MemoryStream();
                ((UCOMIPersistStreamInit)this.comIDtm).Save(new StreamOnMemory(stream), true);
                stream.Position = 0;
                this.dtmPrivateData = stream;
                return;
            }
            NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Warning, 3, this.name + " unable IPersistXXX");
        }

        /// <summary>
        /// The IStream a DTM reads and writes its private data through, over a MemoryStream (in
        /// place of ole32's CreateStreamOnHGlobal).
        /// </summary>
        private class StreamOnMemory : UCOMIStream
        {
            private MemoryStream stream;

            internal StreamOnMemory(MemoryStream stream)
            {
                this.stream = stream;
            }

            public void Read(byte[] pv, int cb, IntPtr pcbRead)
            {
                int count = this.stream.Read(pv, 0, cb);
                if (pcbRead != IntPtr.Zero) { Marshal.WriteInt32(pcbRead, count); }
            }

            public void Write(byte[] pv, int cb, IntPtr pcbWritten)
            {
                this.stream.Write(pv, 0, cb);
                if (pcbWritten != IntPtr.Zero) { Marshal.WriteInt32(pcbWritten, cb); }
            }

            public void Seek(long dlibMove, int dwOrigin, IntPtr plibNewPosition)
            {
                long position = this.stream.Seek(dlibMove, (SeekOrigin)dwOrigin);
                if (plibNewPosition != IntPtr.Zero) { Marshal.WriteInt64(plibNewPosition, position); }
            }

            public void SetSize(long libNewSize)
            {
                this.stream.SetLength(libNewSize);
            }

            public void CopyTo(UCOMIStream pstm, long cb, IntPtr pcbRead, IntPtr pcbWritten)
            {
                throw new NotSupportedException();
            }

            public void Commit(int grfCommitFlags)
            {
            }

            public void Revert()
            {
            }

            public void LockRegion(long libOffset, long cb, int dwLockType)
            {
            }

            public void UnlockRegion(long libOffset, long cb, int dwLockType)
            {
            }

            public void Stat(out STATSTG pstatstg, int grfStatFlag)
            {
                pstatstg = new STATSTG();
                pstatstg.type = 2; // STGTY_STREAM
                pstatstg.cbSize = this.stream.Length;
            }

            public void Clone(out UCOMIStream ppstm)
            {
                throw new NotSupportedException();
            }
        }
    }
}
