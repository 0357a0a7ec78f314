/*
 * A plain record of one link between a parent DTM, the channel it exposes and a child DTM, with
 * their system tags and the channel path.
 */
namespace Draviria.DeviceContainer
{
    class DtmLinkData
    {
        public string channelPath;					// DTMのリンクエレメントパス

        public string parentSystemTag;				// 上位DTMのシステムタグ
        public DtmProxy parentDtm;					// 上位DTMのプロキシ

        public ChannelProxy parentChannel;			// 上位DTMのチャネル

        public string childSystemTag;				// 下位DTMのシステムタグ
        public DtmProxy childDtm;					// 下位DTMのプロキシ
    }
}
