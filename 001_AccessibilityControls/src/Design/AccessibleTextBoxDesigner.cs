/*
 * Design-time renderer for AccessibleTextBox that shows the real control output, label and all, by
 * rendering it into an in-memory writer.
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
	public class AccessibleTextBoxDesigner : ControlDesigner {
		 private AccessibleTextBox textboxInstance;

        public AccessibleTextBoxDesigner() {
        }

        public override void Initialize(IComponent component) {
            // The cast throws InvalidCastException if the designer is attached to any other
            // component type.
            textboxInstance = (AccessibleTextBox)component;
            base.Initialize(component);
        }

        public override string GetDesignTimeHtml() {
            StringWriter sw = new StringWriter();
            HtmlTextWriter tw = new HtmlTextWriter(sw);
            
            textboxInstance.RenderControl(tw);
            return sw.ToString();
       
        }
    

	}


}
