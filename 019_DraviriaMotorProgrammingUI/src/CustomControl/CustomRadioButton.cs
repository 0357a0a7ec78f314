/*
 * A standard WinForms radio button that also carries a free-form string Value, set to empty on
 * construction, plus a component container that InitializeComponent creates and Dispose releases
 * along with the control.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace Draviria.MotorProgrammingUI.CustomControl
{
    public class CustomRadioButton : RadioButton
    {
        #region Public
        public string Value;
        #endregion

        #region Constructor
        public CustomRadioButton() : base()
        {
            InitializeComponent();
            Value = "";
        }
        #endregion

        #region Protected Method
        /// <summary>
        /// The container is disposed only when disposing is true, meaning an explicit Dispose
        /// rather than the finalizer path; base cleanup runs in both cases.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Private
        private System.ComponentModel.IContainer components;
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion
    }
}
