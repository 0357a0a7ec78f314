/*
 * Pairs a protocol id with the channel that offers it.
 */
namespace Draviria.DeviceContainer
{
    class MatchedProtocol
    {
        public string id;
        public ChannelProxy channel;
    }
}
