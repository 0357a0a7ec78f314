using System;
using System.Windows.Forms;

namespace Draviria.IntegrationUI
{
    /// <summary>A form that reaches the program's common resources (the application name, icons).</summary>
    public class FormAccessingCommonResources : Form
    {
        private CommonResources mCommonResources;

        public FormAccessingCommonResources()
            : this((IServiceProvider)null)
        {
        }

        public FormAccessingCommonResources(IServiceProvider serviceProvider)
        {
            mCommonResources = new CommonResources(serviceProvider);
        }

        internal FormAccessingCommonResources(CommonResources commonResources)
        {
            mCommonResources = commonResources;
        }

        internal CommonResources CommonResources
        {
            get { return mCommonResources; }
        }
    }
}
