using System;
using velvatix.Helper;

namespace velvatix.UI.HR
{
    /// <summary>
    /// The employee screen. Its user-defined fields (descriptions, notes, dates and periods with
    /// their picker links) show only when the user vocabulary names them, and all of them in debug
    /// mode.
    /// </summary>
    public partial class EMPUI : UIGenPart
    {
        public EMPUI()
        {
            InitializeComponent();
            // No business object gives the key, so the screen names its own.
            SecurityKey = "velvatix.BO.HR.EMP";
        }

        public override string PartTitle
        {
            get { return SatResourceProxy.ResStr("Employee"); }
        }

        /// <summary>
        /// The business object's type code: the labels' captions are looked up under the same
        /// "EMP.{field}" keys that decide which fields show.
        /// </summary>
        public override object GetIdValue()
        {
            return "EMP";
        }

        private void EMPUI_Load(object sender, EventArgs e)
        {
            if (DesignMode) return;
            HideNonUsedLabels();
        }
    }
}
