namespace Draviria.Integration
{
    using System;
    using System.Diagnostics;
    using Syritia.Components;

    /// <summary>The device container's messages, written to the "DeviceContainer" message log (else traced).</summary>
    public class DeviceContainerOutput : IDeviceContainerOutput
    {
        private const string MessageLogName = "DeviceContainer";
        private readonly IServiceProvider mServiceProvider;

        public DeviceContainerOutput(IServiceProvider serviceProvider)
        {
            mServiceProvider = serviceProvider;
        }

        public void Message(string messageText)
        {
            Message(messageText, null, null, null, IntegrationMessageSeverity.None);
        }

        public void Message(string messageText, IntegrationMessageSeverity severity)
        {
            Message(messageText, null, null, null, severity);
        }

        public void Message(string messageText, object tag)
        {
            Message(messageText, tag, null, null, IntegrationMessageSeverity.None);
        }

        public void Message(string messageText, Uri jumpUri)
        {
            Message(messageText, null, jumpUri, null, IntegrationMessageSeverity.None);
        }

        public void Message(string messageText, object tag, IntegrationMessageSeverity severity)
        {
            Message(messageText, tag, null, null, severity);
        }

        public void Message(string messageText, object tag, Uri jumpUri)
        {
            Message(messageText, tag, jumpUri, null, IntegrationMessageSeverity.None);
        }

        public void Message(string messageText, Uri jumpUri, IntegrationMessageSeverity severity)
        {
            Message(messageText, null, jumpUri, null, severity);
        }

        public void Message(string messageText, object tag, Uri jumpUri, IntegrationMessageSeverity severity)
        {
            Message(messageText, tag, jumpUri, null, severity);
        }

        /// <summary>The log takes a jump, a tag or a severity with the text, in that order of preference.</summary>
        public void Message(string messageText, object tag, Uri jumpUri, Uri helpUri, IntegrationMessageSeverity severity)
        {
            IMessageLogs2 logs = (IMessageLogs2)mServiceProvider.GetService(typeof(IMessageLogs2));
            IMessageLog2 log = logs == null ? null : logs.GetMessageLog(MessageLogName);
            if (log == null)
            {
                Trace.WriteLine(messageText, MessageLogName);
            }
            else if (jumpUri != null)
            {
                log.Message(messageText, jumpUri);
            }
            else if (tag != null)
            {
                log.Message(messageText, tag);
            }
            else
            {
                log.Message(messageText, Severity(severity));
            }
        }

        private static MessageSeverity Severity(IntegrationMessageSeverity severity)
        {
            switch (severity)
            {
                case IntegrationMessageSeverity.Error: return MessageSeverity.Error;
                case IntegrationMessageSeverity.Warning1:
                case IntegrationMessageSeverity.Warning2: return MessageSeverity.Warning;
                case IntegrationMessageSeverity.Information: return MessageSeverity.Information;
                case IntegrationMessageSeverity.Debug: return MessageSeverity.Debug;
                default: return MessageSeverity.None;
            }
        }
    }
}
