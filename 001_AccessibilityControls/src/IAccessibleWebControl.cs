/*
 * Label contract that the accessible text box and drop-down list share: label text, placement and
 * style.
 */
using System.Web.UI; 
using System.Web.UI.WebControls; 

namespace AccessibilityControls { 
  public enum LabelPosition { 
    None, 
    Above, 
    Left
  }; 
  public interface IAccessibleWebControl { 
    string LabelText { get; set; } 
    LabelPosition LabelPosition { get; set; } 
    Style LabelStyle { get; } 
  }
} 
