/*
 * Design-time renderer for AccessibleDropDownList. Initialize keeps the component cast to that
 * type, and GetDesignTimeHtml renders the control, label included, into a string for the designer
 * surface.
 */
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Web.UI.Design;
using System.IO;

namespace AccessibilityControls.Design
{
	public class AccessibleDropDownListDesigner : ControlDesigner {
		private AccessibleDropDownList ddlInstance;

        public AccessibleDropDownListDesigner() {
        }

        public override void Initialize(IComponent component) {
            ddlInstance = (AccessibleDropDownList)component;
            base.Initialize(component);
        }

        public override string GetDesignTimeHtml() {
            StringWriter sw = new StringWriter();
            HtmlTextWriter tw = new HtmlTextWriter(sw);

            // Relies on Initialize having run; the control's own Render supplies the label markup.
            ddlInstance.RenderControl(tw);
            return sw.ToString();

        }
	}
}
