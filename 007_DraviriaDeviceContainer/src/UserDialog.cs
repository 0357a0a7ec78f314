/*
 * Answers FDT user-message requests. Show reads the message type, buttons, default button, title
 * and text lines from the request XML, then shows a WinForms message box owned by the given form.
 * It returns the request XML with a resultMessage attribute naming the pressed button. The tables
 * built in the constructor translate XML attribute values into MessageBox enums, and the
 * DialogResult back into a button name. Any failure, including an attribute value missing from a
 * table, instead returns the request with resultStatus set to denied. Deny produces that same
 * answer without showing anything.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using MSXML2;
using Jigfdt.Fdt100;
using System.Runtime.Serialization.Formatters.Binary;
using Draviria.DeviceContainer.Properties;
using Draviria.MotorProgrammingInfo;
using Draviria.DeviceSchema;

namespace Draviria.DeviceContainer
{
    class UserDialog
    {
        /// <summary>
        /// Prefix and schema pairs passed to MsXmlDocument. The fdt prefix is the one that the
        /// TextLine XPath in Show relies on.
        /// </summary>
        private string[,] schemasName = {
                    { "fdt", "FDTDataTypesSchema.xml" },
                    { "", "FDTUserMessageSchema.xml" }
                                        };
        private IDictionary<string, MessageBoxIcon> mbIconTable;
        private IDictionary<string, MessageBoxButtons> mbButtonsTable;
        /// <summary>
        /// Which default buttons are valid depends on the button set: the outer key is the
        /// messageButtons value and the inner key is the messageDefault value. For example,
        /// buttonsYesNoCancel with buttonNo gives Button2. A default naming a button that is not in
        /// the set throws, and the request is denied.
        /// </summary>
        private IDictionary<string, IDictionary<string, MessageBoxDefaultButton>> mbDefaultTable;
        /// <summary>
        /// Reverse mapping used to write the answer; DialogResult.None maps to nobutton.
        /// </summary>
        private IDictionary<DialogResult, string> mbButtonNameTable;
        private Form owner;

        internal UserDialog(Form parentForm)
        {
            this.owner = parentForm;
            this.mbIconTable = new Dictionary<string, MessageBoxIcon>();
            this.mbIconTable.Add("messageExclamation", MessageBoxIcon.Exclamation);
            this.mbIconTable.Add("messageInformation", MessageBoxIcon.Asterisk);
            this.mbIconTable.Add("messageQuestion", MessageBoxIcon.Question);
            this.mbIconTable.Add("messageStop", MessageBoxIcon.Hand);
            this.mbIconTable.Add("default", MessageBoxIcon.None);
            this.mbButtonsTable = new Dictionary<string, MessageBoxButtons>();
            this.mbButtonsTable.Add("buttonsAbortRetryIgnore", MessageBoxButtons.AbortRetryIgnore);
            this.mbButtonsTable.Add("buttonsOk", MessageBoxButtons.OK);
            this.mbButtonsTable.Add("buttonsOkCancel", MessageBoxButtons.OKCancel);
            this.mbButtonsTable.Add("buttonsRetryCancel", MessageBoxButtons.RetryCancel);
            this.mbButtonsTable.Add("buttonsYesNo", MessageBoxButtons.YesNo);
            this.mbButtonsTable.Add("buttonsYesNoCancel", MessageBoxButtons.YesNoCancel);
            this.mbButtonsTable.Add("default", MessageBoxButtons.OK);
            this.mbDefaultTable = new Dictionary<string, IDictionary<string, MessageBoxDefaultButton>>();
            IDictionary<string, MessageBoxDefaultButton> dif;
            dif = new Dictionary<string, MessageBoxDefaultButton>();
            dif.Add("buttonAbort", MessageBoxDefaultButton.Button1);
            dif.Add("buttonRetry", MessageBoxDefaultButton.Button2);
            dif.Add("buttonIgnore", MessageBoxDefaultButton.Button3);
            this.mbDefaultTable.Add("buttonsAbortRetryIgnore", dif);
            dif = new Dictionary<string, MessageBoxDefaultButton>();
            dif.Add("buttonOk", MessageBoxDefaultButton.Button1);
            this.mbDefaultTable.Add("buttonsOk", dif);
            // The default key shares the buttonsOk inner table, which fits default's OK mapping in
            // mbButtonsTable.
            this.mbDefaultTable.Add("default", dif);
            dif = new Dictionary<string, MessageBoxDefaultButton>();
            dif.Add("buttonOk", MessageBoxDefaultButton.Button1);
            dif.Add("buttonCancel", MessageBoxDefaultButton.Button2);
            this.mbDefaultTable.Add("buttonsOkCancel", dif);
            dif = new Dictionary<string, MessageBoxDefaultButton>();
            dif.Add("buttonRetry", MessageBoxDefaultButton.Button1);
            dif.Add("buttonCancel", MessageBoxDefaultButton.Button2);
            this.mbDefaultTable.Add("buttonsRetryCancel", dif);
            dif = new Dictionary<string, MessageBoxDefaultButton>();
            dif.Add("buttonYes", MessageBoxDefaultButton.Button1);
            dif.Add("buttonNo", MessageBoxDefaultButton.Button2);
            this.mbDefaultTable.Add("buttonsYesNo", dif);
            dif = new Dictionary<string, MessageBoxDefaultButton>();
            dif.Add("buttonYes", MessageBoxDefaultButton.Button1);
            dif.Add("buttonNo", MessageBoxDefaultButton.Button2);
            dif.Add("buttonCancel", MessageBoxDefaultButton.Button3);
            this.mbDefaultTable.Add("buttonsYesNoCancel", dif);
            this.mbButtonNameTable = new Dictionary<DialogResult, string>();
            this.mbButtonNameTable.Add(DialogResult.Abort, "buttonAbort");
            this.mbButtonNameTable.Add(DialogResult.Retry, "buttonRetry");
            this.mbButtonNameTable.Add(DialogResult.Ignore, "buttonIgnore");
            this.mbButtonNameTable.Add(DialogResult.OK, "buttonOk");
            this.mbButtonNameTable.Add(DialogResult.Cancel, "buttonCancel");
            this.mbButtonNameTable.Add(DialogResult.None, "nobutton");
            this.mbButtonNameTable.Add(DialogResult.Yes, "buttonYes");
            this.mbButtonNameTable.Add(DialogResult.No, "buttonNo");
        }

        /// <summary>
        /// Returns the answer XML as a string. systemTag is used only when the call is passed on to
        /// the UI thread.
        /// </summary>
        public string Show(string systemTag, string userMessage)
        {
            MsXmlDocument userMsg = new MsXmlDocument(this.schemasName);
            try
            {
                userMsg.LoadXmlDoc(userMessage);

                string xpath = "//FDT/FDTUserMessage/@messageType";
                string msgType = userMsg.GetXmlNodeValue(xpath);
                // Each indexer throws KeyNotFoundException for a value not in its table. That
                // lands in the catch below and the request is denied.
                MessageBoxIcon icon = this.mbIconTable[msgType];

                xpath = "//FDT/FDTUserMessage/@messageButtons";
                string msgBtns = userMsg.GetXmlNodeValue(xpath);
                MessageBoxButtons buttons = this.mbButtonsTable[msgBtns];

                xpath = "//FDT/FDTUserMessage/@messageDefault";
                string msgDefault = userMsg.GetXmlNodeValue(xpath);
                MessageBoxDefaultButton defaultButton = mbDefaultTable[msgBtns][msgDefault];

                xpath = "//FDT/FDTUserMessage/@title";
                string title = userMsg.GetXmlNodeValue(xpath);

                xpath = "//FDT/FDTUserMessage/TextLine/@fdt:string";
                string[] textLine = userMsg.GetXmlNodesValue(xpath);
                string text = string.Empty;
                // Every line gets a trailing newline, so the lines A and B become "A\nB\n".
                foreach (string txt in textLine)
                {
                    text = text + txt + "\n";
                }

                // When called from another thread, Show runs again on the owner's UI thread with
                // the original arguments and returns that call's XML, discarding the document
                // parsed here. With no owner, the box is shown on the calling thread.
                if ((this.owner != null) && this.owner.InvokeRequired)
                {
                    delegateShow del = this.Show;
                    return this.owner.Invoke(del, new object[2] { systemTag, userMessage }) as string;
                }
                DialogResult result = MessageBox.Show(this.owner, text, title, buttons, icon, defaultButton);

                // Adds the pressed button's name to the request document, which is then returned
                // whole.
                userMsg.AddXmlAttribute("//FDT/FDTUserMessage", "resultMessage", this.mbButtonNameTable[result]);
            }
            catch (System.Exception ex)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 1, ex.Message + "\n" + ex.StackTrace);

                // The document is reloaded from the original text, so the denied answer carries no
                // partial edits from the try block.
                userMsg.LoadXmlDoc(userMessage);
                userMsg.AddXmlAttribute("//FDT/FDTUserMessage", "resultStatus", "denied");
            }

            return userMsg.XmlObject.xml;
        }

        /// <summary>
        /// Marks the request as denied without showing anything. If the XML cannot be loaded, the
        /// error is traced and whatever the document holds is returned.
        /// </summary>
        internal string Deny(string systemTag, string userMessage)
        {
            MsXmlDocument userMsg = new MsXmlDocument(this.schemasName);
            try
            {
                userMsg.LoadXmlDoc(userMessage);
                userMsg.AddXmlAttribute("//FDT/FDTUserMessage", "resultStatus", "denied");
            }
            catch (System.Exception ex)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 1, ex.Message + "\n" + ex.StackTrace);
            }

            return userMsg.XmlObject.xml;
        }

        /// <summary>
        /// Shows a plain OK box with a warning icon and returns the button name from
        /// mbButtonNameTable, normally buttonOk. Unlike Show, it does not switch to the UI thread.
        /// </summary>
        public string ShowErrorMessage(string caption, string userMessage)
        {
            DialogResult result = MessageBox.Show(this.owner, userMessage, caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1);

            return this.mbButtonNameTable[result];
        }

        /// <summary>
        /// Matches Show's signature so that Show can be passed to Control.Invoke.
        /// </summary>
        private delegate string delegateShow(string systemTag, string userMessage);
    }
}
