/*
 * Declares the delegate types used by the ProgrammingEditor user control for find/replace
 * callbacks and page printing; this part of the partial class holds no fields or methods. The
 * class takes on many command interfaces covering editing, find, replace, printing, compiling,
 * downloading, uploading, running, import and export, plus URI jumping. The using region brings in
 * the object-store, device-container, compiler and UI namespaces the class draws on, and the
 * FieldbusInstallConfiguration alias makes that name resolve to the device container's type
 * whatever other imported namespaces declare.
 */
#region Using directives
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Printing;
using System.Windows.Forms;
using Syritia.ObjectStore;
using Syritia.ObjectStore.DomainObjects;
using Syritia.UIFramework;
using Draviria.DeviceContainer.V3.FdtDeviceContainer;
using FieldbusInstallConfiguration = Draviria.DeviceContainer.V3.FdtDeviceContainer.FieldbusInstallConfiguration;
using Draviria.Integration.Services;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.IntegrationUI;
using Draviria.IntegrationDomain;
using Draviria.MotorProgrammingData;
using Draviria.MotorProgrammingData.TransferSupport;
using Draviria.MotorProgrammingData.TransferSupport.RowData;
using Draviria.MotorProgrammingInfo;
using Draviria.MotorProgrammingInfo.Plugin;
using Draviria.MotorProgrammingInfo.Compiler;
using Draviria.MotorProgrammingInfo.Compiler.Hex;
using Draviria.MotorProgrammingMessage.Globalization;
using Draviria.MotorProgrammingUI.CodeEditor;
using Draviria.MotorProgrammingUI.MessageManager;
using ProgrammingUI.Commands;
using Draviria.MotorProgrammingUI.MessageManager.Globalization;
using Draviria.MotorProgrammingUI.CustomControl;
using Draviria.MotorProgrammingCommon.UI.CustomControl;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingCommon.Globalization;
using Draviria.MotorProgrammingCommon.Util;
using Draviria.MotorProgrammingCommon.Types;
using Draviria.MotorProgrammingUI.Converter;
using Draviria.MotorProgrammingUI.FindReplace;
using Microsoft.VisualBasic.CompilerServices;
#endregion

namespace Draviria.MotorProgrammingUI
{
    /// <summary>
    /// Programming Editor.
    /// </summary>
    public partial class ProgrammingEditor : UserControl, IToolboxCategoryProvider, IProgramEditorControl,
    IEditorControl,
    ITransactionProvider,
    IEditCommand,
        IEditCutCommand,
        IEditCopyCommand,
        IEditPasteCommand,
        IEditInsertCommand,
        IEditDeleteCommand,
        IEditFindCommand,
        IEditReplaceCommand,
        IFilePrintCommand,
        IProgramCommand,
        IProgramCompileCommand,
        IProgramDownloadCommand,
        IProgramUploadCommand,
        IProgramCompileDownloadCommand,
        IProgramPasswordSetCommand,
        IProgramSaveCommand,
        IProgramLoadCommand,
        IProgramClearCommand,
        IProgramRunCommand,
        IProgramContinueCommand,
        IProgramStopCommand,
        IProgramNewCommand,
        IProgramAddCommand,
        IProgramDelCommand,
        IProgramImportCommand,
        IProgramExportCommand,
        IJumpableUri
    {
        /// <summary>
        /// Signature for a public callback that receives the whole dialog state; through
        /// FindReplaceDialogVO's getters it can reach the active tab's target, the search string
        /// and the replacement string.
        /// </summary>
        public delegate void FindReplaceCallback(FindReplaceDialogVO findReplaceDialogVO);
        /// <summary>
        /// Same as FindReplaceCallback but with an extra untyped parameter list, so any
        /// caller-specific values must be cast back by the receiver.
        /// </summary>
        public delegate void FindReplacePrivateCallback(FindReplaceDialogVO findReplaceDialogVO,
            List<object> parameters);

        #region Private Delegate Definition
        /// <summary>
        /// Private, so only code inside ProgrammingEditor can declare or invoke this type; it takes
        /// the print event arguments, a font, a font size and the function tab page to print, and
        /// returns a bool.
        /// </summary>
        private delegate bool PrintPageCallback(PrintPageEventArgs e,
            System.Drawing.Font font, int fontSize, TabPage functionTabPage);
        #endregion
    }
}
