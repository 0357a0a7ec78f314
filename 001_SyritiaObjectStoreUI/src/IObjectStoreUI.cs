using Syritia.ObjectStore;
using Syritia.UIFramework;
using System;
using System.Collections.Generic;

namespace Syritia.ObjectStoreUI
{
    public interface IFileSaveCommand
    {
        /// <summary>
        /// SaveSolution(bool onClosing) has the same shape, so a command can hand its argument
        /// straight through.
        /// </summary>
        bool Save(bool onClosing);
    }

    public interface IFileSaveAsCommand
    {
        bool SaveAs();
    }

    public interface IFileCloseCommand
    {
        bool Close();

        bool Closing();
    }

    public interface IObjectStoreUI
    {
        IObjectStore ObjectStore { get; }
        IUIFramework UIFramework { get; }
        IMessageHandler MessageHandler { get; }
        ObjectStoreUIConfiguration Configuration { get; }
        IList<RecentFileConfigurationItem> RecentFiles { get; }

        void OpenSolution(string filename);
        void OpenProjectSolution(string filename);
        void OpenCatalogSolution(string filename);
        void OpenClipboardSolution(string filename);
        void OpenLexiconSolution(string filename);
        /// <summary>
        /// Unlike the other Open methods this returns bool, so a caller can fall back as
        /// SolutionStartup.OpenLastOpenedSolutionOrNewSolution describes.
        /// </summary>
        bool OpenLastSolution();
        void NewSolution();
        void NewProjectSolution();
        void NewCatalogSolution();
        void NewClipboardSolution();
        void NewLexiconSolution();
        bool SaveSolution(bool onClosing);
        bool SaveSolutionAs();
        bool CloseSolution();

        /// <summary>
        /// Removes path from RecentFiles.
        /// </summary>
        void RemoveRecentFile(string path);
    }

    /// <summary>
    /// Specifies how a solution will inited during startup.
    /// </summary>
    [Serializable]
    public enum SolutionStartup
    {
        /// <summary>
        /// No solution.
        /// </summary>
        Empty,

        /// <summary>
        /// A new solution.
        /// </summary>
        NewSolution,

        /// <summary>
        /// Open last solution.
        /// </summary>
        OpenLastOpenedSolutionOrEmpty,

        /// <summary>
        /// Open last solution if available, otherwise a new solution.
        /// </summary>
        OpenLastOpenedSolutionOrNewSolution
    }
}
