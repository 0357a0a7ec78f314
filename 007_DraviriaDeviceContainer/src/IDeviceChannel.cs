using System.Collections.Generic;

namespace Draviria.DeviceContainer
{
    /// <summary>
    /// A channel of a DTM: its path, its tag and the protocols (uuid, name) it supports.
    /// </summary>
    public interface IDeviceChannel
    {
        string ChannelPath { get; }

        string ChannelTag { get; }

        IDictionary<string, string> SupportProtocols { get; }

        string GetParams(string protocolUuid);

        bool SetParams(string protocolUuid, string chParamsXml);
    }
}
