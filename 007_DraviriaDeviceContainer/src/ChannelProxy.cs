using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;
using Jigfdt.Fdt100;
using Draviria.DeviceSchema;
using Draviria.DeviceContainer.Properties;

namespace Draviria.DeviceContainer
{
    [Serializable]
    public class ChannelProxy : IDeviceChannel
    {
        #region private variables

        /// <summary>
        /// Prefix and schema file pairs for MsXmlDocument. The fdt prefix resolves the fdt: steps
        /// in the bus category XPath below.
        /// </summary>
        private string[,] schemasName = new string[2, 2] { { "fdt", "FDTDataTypesSchema.xml" }, { "", "DTMProtocolsSchema.xml" } };
        private string channelPath;
        private string channelTag;
        private IDictionary<string, string> supportProtocols = new Dictionary<string, string>();
        private IFdtChannel comIFdtChannel;
        /// <summary>
        /// A non-empty value is the scan id that was passed to ScanRequest.
        /// </summary>
        private string activeScan = string.Empty;//using the empty string indecate the scan operation isn't in-progress
        private DTMChannelFunctionsSchema functions;
        private IDictionary<string, IDeviceActiveX> activeChAxControl = new Dictionary<string, IDeviceActiveX>();
        private DTMFunctionCallSchema functionCall = new DTMFunctionCallSchema();

        #endregion

        #region public properties

        /// <summary>
        /// get channel path
        /// </summary>
        public string ChannelPath
        {
            get { return channelPath; }
        }

        public string ChannelTag
        {
            get { return channelTag; }
        }

        public IDictionary<string, string> SupportProtocols
        {
            get { return supportProtocols; }
        }

        internal IDictionary<string, IDeviceActiveX> ActiveChAxControl
        {
            get { return activeChAxControl; }
        }

        internal IFdtCommunication ComIFdtCommunication
        {
            get { return (IFdtCommunication)comIFdtChannel; }
        }

        internal string ActiveScan
        {
            get { return activeScan; }
        }
        
        #endregion

        /// <summary>
        /// the constructor
        /// </summary>
        internal ChannelProxy(IFdtChannel iFdtChannel)
        {
            comIFdtChannel = iFdtChannel;
            channelPath = comIFdtChannel.GetChannelPath();
            char[] separator = { '/' };
            string[] paths = channelPath.Split(separator);
            // For example, "a/B/c" splits into three parts and the tag becomes "B". A path without
            // '/' gives one part and is rejected.
            if (paths.Length < 2)//If the channelPath is incorrect.
            {
                 throw new InvalidOperationException(Resources.IncorrectBehaviorText);
            }
            channelTag = paths[1];

            if(comIFdtChannel is IFdtCommunication)//If the channel supports communication, it should support communication protocols.
            {
                IFdtCommunication comIFdtCommunication = (IFdtCommunication)comIFdtChannel;
                string protocolTypeNames = comIFdtCommunication.GetSupportedProtocols();
                MsXmlDocument document = new MsXmlDocument(schemasName);
                document.LoadXmlDoc(protocolTypeNames);
                IDictionary<string, string> protocols = document.GetElementsAttrValue("//FDT/fdt:BusCategories/fdt:BusCategory",
                    "busCategory", "busCategoryName"); //To get all the support protocol's name and uuid.
                supportProtocols.Clear();
                foreach (string uuid in protocols.Keys)
                {
                    // Keys are stored lower-case, so GetParams and SetParams only match lower-case
                    // uuids. Two uuids that differ only in case make Add throw and the constructor
                    // fail.
                    supportProtocols.Add(uuid.ToLowerInvariant(), protocols[uuid]);
                }
            }
        }

        ~ChannelProxy()
        {
        }

        internal string GetChannelPath()
        {
            // Refreshes the cached path only. ChannelTag keeps the value taken in the constructor.
            channelPath = comIFdtChannel.GetChannelPath(); ;
            return channelPath;

        }

        /// <summary>
        /// get the channel parameters
        /// </summary>
        /// <param name="protocolUuid">the protocol uuid</param>
        /// <returns>the channel parameter</returns>
        public string GetParams(string protocolUuid)
        {
            // Returns the empty string both for an unsupported protocol and for a failure, which
            // is only traced.
            string chaParam = string.Empty;
          
            try
            {
                if (supportProtocols.ContainsKey(protocolUuid))
                {
                    chaParam = comIFdtChannel.GetChannelParameters(@"FDT", protocolUuid);
                }
            }
            catch (Exception e)
            {
                NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Error,
                 (int)NetworkTopology.TraceId.Channel, channelPath + ", " + e.Message + "\n" + e.StackTrace);
            }
           
            return chaParam;
        }

        /// <summary>
        /// Sets the parameters to be used by the communication channel and supported communication protocols.
        /// </summary>
        /// <param name="chParamsXml">the channel parameters</param>
        /// <param name="protocolUuid">the protocol uuid</param>
        /// <returns>true-the channel parameter is set correctly</returns>
        public bool SetParams(string protocolUuid, string chParamsXml)
        {
            // Returns false both when the channel rejects the parameters and when the call throws.
            bool result = false;
         
            try
            {
                if (supportProtocols.ContainsKey(protocolUuid))
                {
                    result = comIFdtChannel.SetChannelParameters(@"FDT", protocolUuid, chParamsXml);
                }
            }
            catch (Exception e)
            {
                NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Error,
                (int)NetworkTopology.TraceId.Channel, channelPath + ", " + e.Message + "\n" + e.StackTrace);
            }
            
            return result;
        }
        
        /// <summary>
        /// get the channel's functions
        /// </summary>
        internal void GetFunctions()
        {
            //if this is a IFdtChannelActiveXInformation object, the "showChannelConfigurationPanel" is useful
            // the "showChannelDiagnosisPanel" is useless in this stage
            if (comIFdtChannel is IFdtChannelActiveXInformation)
            {
                IFdtChannelActiveXInformation actx = (IFdtChannelActiveXInformation)comIFdtChannel;
                string functionsXml = actx.GetChannelFunctions("<?xml version=\"1.0\"?><FDT xmlns=\"x-schema:FDTOperationPhaseSchema.xml\" operationPhase=\"notSupported\"/>");
                // functions is assigned only here, so CreateActiveXControl needs this method to
                // have run first.
                functions = new DTMChannelFunctionsSchema();
                functions.Deserialize(functionsXml);
            }
        }

        /// <summary>
        /// check the system tag is a node
        /// </summary>
        internal bool IsLinkDevice(string systemTag)
        {
            // Throws InvalidCastException if the channel does not implement
            // IFdtChannelSubTopology. The same holds for the link, unlink and scan methods.
            IFdtChannelSubTopology comIDcIFdtChannelSubTopology = (IFdtChannelSubTopology)comIFdtChannel;
            return comIDcIFdtChannelSubTopology.ValidateAddChild(systemTag);
        }

        /// <summary>
        /// link a device
        /// </summary>
         internal void LinkDevice(string systemTag)
        {
            IFdtChannelSubTopology comIDcIFdtChannelSubTopology = (IFdtChannelSubTopology)comIFdtChannel;
            comIDcIFdtChannelSubTopology.OnAddChild(systemTag);
        }

        /// <summary>
        /// check the system tag is a node
        /// </summary>
        internal bool IsUnlinkDevice(string systemTag)
        {
            IFdtChannelSubTopology comIDcIFdtChannelSubTopology = (IFdtChannelSubTopology)comIFdtChannel;
            return comIDcIFdtChannelSubTopology.ValidateRemoveChild(systemTag);
        }

        /// <summary>
        /// unlink a device from this channel
        /// </summary>
        internal void UnlinkDevice(string systemTag)
        { 
            IFdtChannelSubTopology comIDcIFdtChannelSubTopology = (IFdtChannelSubTopology)comIFdtChannel;
            comIDcIFdtChannelSubTopology.OnRemoveChild(systemTag);
        }
        
        /// <summary>
        /// do scan operation
        /// Set the System.Guid.NewGuid as the ScanId.
        /// </summary>
        internal bool Scan()
        {
            bool result = false;

            // Only one scan may be pending per channel.
            if (activeScan != string.Empty)// there are a scan operation is in-progress 
            {
                return false;
            }
            
            Guid scanId = Guid.NewGuid();
            // The id is stored before the request so that it is passed to ScanRequest. It is
            // cleared again on rejection so that a later Scan is allowed.
            activeScan = scanId.ToString();
            
            IFdtChannelSubTopology comIDcIFdtChannelSubTopology = (IFdtChannelSubTopology)comIFdtChannel;
            result = comIDcIFdtChannelSubTopology.ScanRequest(activeScan);

            if (!result) // the scan request is not accepted
            {
                activeScan = string.Empty;
            }

            return result;
        }

        /// <summary>
        /// cancel scan operation
        /// using the empty string indecate the scan operation isn't in-progress
        /// </summary>
        internal bool CancelScan()
        {
            bool result = true;

            // With no scan pending, nothing is sent and true is returned.
            if (!string.IsNullOrEmpty(activeScan))
            {
                IFdtChannelSubTopology comIDcIFdtChannelSubTopology = (IFdtChannelSubTopology)comIFdtChannel;
                result = comIDcIFdtChannelSubTopology.ScanRequest(activeScan);
            }
            return result;
        }

        /// <summary>
        /// scan notification
        /// </summary>
        internal void NotifyScaned(string response)
        {
            // Any notification ends the pending scan, whatever the response holds.
            activeScan = string.Empty;
        }

        internal IDeviceActiveX CreateActiveXControl(string funcId)
        {
            IDeviceActiveX axControl = null;
            // Throws FormatException for a non-numeric funcId outside the try block. It also
            // overwrites the shared functionCall, whose first item must exist.
            functionCall.Items[0].FDTFunctionCall[0].functionId = int.Parse(funcId, CultureInfo.InvariantCulture);
            string xmlArguments = functionCall.SerializeXdr();

            Guid guid = System.Guid.NewGuid();
            string invokeId = guid.ToString();
            MsXmlDocument document = new MsXmlDocument(functions.SchemasName);
            document.LoadXmlDoc(functions.FunctionsXmlText);
            string functionPath = "//*[@functionId='" + funcId + "']";
            IList<IDictionary<string, string>> attrContents = document.GetXmlNodesContent(functionPath);
            // Exactly one function entry must match.
            if ((attrContents.Count > 1) || (attrContents.Count == 0)) 
            {
                throw new InvalidOperationException(Resources.FunctionErrorText);
            }

            string activeXGuid = string.Empty;

            if (comIFdtChannel is IFdtChannelActiveXInformation)
            {
                IFdtChannelActiveXInformation actx = (IFdtChannelActiveXInformation)comIFdtChannel;
                activeXGuid = actx.GetChannelActiveXGuid(xmlArguments);
            }

            // A channel without IFdtChannelActiveXInformation leaves the GUID empty, so it always
            // ends up here.
            if (activeXGuid == string.Empty)
            {
                throw new InvalidOperationException(Resources.FunctionErrorText);
            }

            try
            {
                // A malformed GUID or a class that cannot be created is only traced, and null is
                // returned.
                Guid axCls = new Guid(activeXGuid);
                object activeXObject = UnsafeNativeMethods.CreateObject(axCls);

                if (activeXObject != null)
                {
                    if (Marshal.IsComObject(activeXObject)) //determine whether it is a com type object
                    {
                        // The COM wrapper receives the GUID string, not the instance created
                        // above.
                        ActiveXControlWrapper activeXControl = new ActiveXControlWrapper(activeXGuid);
                        activeXControl.SetEnviroment(invokeId, xmlArguments, comIFdtChannel);

                        axControl = activeXControl;
                    }
                    else
                    {
                        ManagedActiveXControlWrapper mngActiveXControl = new ManagedActiveXControlWrapper(activeXObject);
                        mngActiveXControl.SetEnviroment(invokeId, xmlArguments, comIFdtChannel);

                        axControl = mngActiveXControl;
                    }
                }

                // Each invokeId is a fresh GUID, so Add does not collide.
                activeChAxControl.Add(invokeId, axControl);
            }
            catch(Exception e)
            {
                NetworkTopology.Trace.TraceEvent(System.Diagnostics.TraceEventType.Error,
                (int)NetworkTopology.TraceId.ActiveX, channelPath + ", " + e.Message + "\n" + e.StackTrace);
            }

            return axControl;
        }

        internal bool ReleaseActiveXControl(string invokeId)
        {
            // Throws KeyNotFoundException for an unknown id. The entry stays in the map until
            // NotifyAxControlClosed removes it.
            return activeChAxControl[invokeId].ComPrepareToRelease();
        }


        /// <summary>
        /// Notify that a ActiveX control has closed.
        /// The axId is the switch to remove the dic item.
        /// </summary>
        /// <remarks>this function can be called in a thread other 
        /// than the UI-thread so that we have to handel the result using invoke
        /// </remarks>
        /// <param name="sender">the ActiveX control intance</param>
        /// <param name="e">argument</param>
        internal void NotifyAxControlClosed(object sender, FdtEventArgs e)
        {
            string invokeId = e.Id;
            // Unknown ids are ignored. Otherwise the wrapper is disposed before its entry is
            // removed.
            if (activeChAxControl.ContainsKey(invokeId))
            {
                ((IDisposable)activeChAxControl[invokeId]).Dispose();
                activeChAxControl.Remove(invokeId);
            }   
        }
    }
}
