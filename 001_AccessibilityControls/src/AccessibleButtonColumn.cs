/*
 * Grid column that shows a ButtonColumn's command buttons but switches them to HTML push buttons
 * when the current browser reports no JavaScript, since link buttons post back through script.
 * Header and footer cells use BoundColumn's own rendering. Every other cell is delegated to a
 * private ButtonColumn, and these properties forward to it.
 */
using System;
using System.Web;
using System.Web.UI.WebControls;
using System.Reflection;
using System.Drawing.Design;


namespace AccessibilityControls
{
	/// <summary>
	/// AccessibleButtonColumn - adds an HTML push button to the table cell
	/// when the browser has no JavaScript support
	/// </summary>

	public class AccessibleButtonColumn : BoundColumn {

		ButtonColumn bc;

		public AccessibleButtonColumn() {
			bc = new ButtonColumn();
		}

		public override void Initialize() {
			base.Initialize();
			bc.Initialize();

			if (this.DesignMode) {
				Type type = typeof(BoundColumn);
				FieldInfo fi = type.BaseType.GetField("designMode", BindingFlags.Instance | BindingFlags.NonPublic);
				// typeof(BoundColumn).BaseType is DataGridColumn, which declares designMode, so
				// the field can be set on the inner ButtonColumn as well.
				fi.SetValue(bc, true);
			}
		}

		public override void InitializeCell (TableCell cell, int columnIndex, ListItemType itemType) {

			if (itemType == ListItemType.Header || itemType == ListItemType.Footer) {
				// add everything else

				base.InitializeCell(cell, columnIndex, itemType);
				return;
			}

			// use buttonType "push" instead of "link" that asp.net declares.

            bool jsEnabled = (HttpContext.Current != null && 
                HttpContext.Current.Request.Browser.JavaScript);

            
			// With no HttpContext, jsEnabled is false, so outside a request the push button is
			// chosen unless in design mode. The change is written to the inner column and stays
			// there for later cells.
			if (!DesignMode && !jsEnabled) {
				ButtonType = ButtonColumnType.PushButton;
			}

			bc.InitializeCell(cell, columnIndex, itemType);
                        
		}

		#region Underlying button properties
		public ButtonColumnType ButtonType {  
			get {
				return bc.ButtonType;
			}
			set {
				bc.ButtonType = value;
			}
		}

		public string CommandName { 
			get {
				return bc.CommandName;
			}
			set {
				bc.CommandName = value;
			}
		}

		public string DataTextField {
			get {
				return bc.DataTextField;
			}
			set {
				bc.DataTextField = value;
			}
		}

		public string DataTextFormatString {
			get {
				return bc.DataTextFormatString;
			}
			set {
				bc.DataTextFormatString = value;
			}
		}

		public string Text {
			get {
				return bc.Text;
			}
			set {
				bc.Text = value;
			}
		}

		#endregion
                
  

	}
}
