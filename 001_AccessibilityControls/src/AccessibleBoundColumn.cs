/*
 * Grid column that renders header and footer cells through AccessibleDataGridColumn, so a sortable
 * header becomes a real button when the browser lacks JavaScript. Every other cell goes to a
 * private BoundColumn that does the data binding, and DataField, DataFormatString and ReadOnly are
 * stored on that inner column.
 */
using System;
using System.Web.UI.WebControls;
using System.Resources;
using Microsoft.VisualBasic;
using System.ComponentModel;
using System.Reflection;
using System.Drawing.Design;

namespace AccessibilityControls
{
	/// <summary>
	///  AccessibleBoundColumn - server control used in the accessibleDataGrid
	///  Control wraps ASP.NET's BoundColumn Control for source data binding
	/// 
	/// </summary>
	public class AccessibleBoundColumn : AccessibleDataGridColumn{

		BoundColumn bc;

		public AccessibleBoundColumn() {
			bc = new BoundColumn();
		}

		public override void Initialize() {
			base.Initialize();
			bc.Initialize();

			if (this.DesignMode) {
				Type type = typeof(BoundColumn);
				// Sets the non-public designMode field, declared on DataGridColumn, on the inner
				// column by reflection, so that column also reports design mode.
				FieldInfo fi = type.BaseType.GetField("designMode", BindingFlags.Instance | BindingFlags.NonPublic);
				fi.SetValue(bc, true);
			}
		}

		public override void InitializeCell (TableCell cell, int columnIndex, ListItemType itemType) {
			if (itemType == ListItemType.Header || itemType == ListItemType.Footer) {
				// add everything else

				base.InitializeCell(cell, columnIndex, itemType);
				
				return;
			}

			// Every cell that is neither header nor footer gets the inner BoundColumn's bound
			// output.
			bc.InitializeCell(cell, columnIndex, itemType);
		}

		#region Underlying BoundColumn Property Methods and Server Control Defaults

		[DefaultValue("")]
		public string DataField {
			get {
				return bc.DataField;
			}
			set {
				bc.DataField = value;
			}
		}

		[DefaultValue("")]
		public string DataFormatString {
			get {
				return bc.DataFormatString;
			}
			set {
				bc.DataFormatString = value;
			}
		}

		[DefaultValue(false)] 
		public bool ReadOnly {
			get {
				return bc.ReadOnly;
			}
			set {
				bc.ReadOnly = value;
			}
		}

		#endregion

	}

}
