/*
 * Drop-down list that writes its own HTML label before the select element, tied to the list by a
 * for attribute naming its ClientID. Label text and position are kept in ViewState. The lazily
 * created label style keeps its own state, which is saved beside the base state in a two-slot
 * array and reloaded from it on postback.
 */
using System.Web;
using System.Web.UI.WebControls;
using System.Web.UI;
using System.ComponentModel;

namespace AccessibilityControls {
  [Designer("AccessibilityControls.Design.AccessibleDropDownListDesigner")] public class AccessibleDropDownList : DropDownList, IAccessibleWebControl {
    /// <summary>
    /// Stays null until LabelStyle is first read, so an unused style adds nothing to Render or to
    /// view state.
    /// </summary>
    private Style _labelStyle;
    public AccessibleDropDownList() {
    }

    public LabelPosition LabelPosition {
      get {
          object position = this.ViewState["DropDownListBoxLabelPosition"];
          if (position == null) {
              return AccessibilityControls.LabelPosition.Left;
          } else {
              return (LabelPosition) position;
          }
      }
      set {
          this.ViewState["DropDownListBoxLabelPosition"] = value;
      }
  }

    public Style LabelStyle {
      get {
          if (this._labelStyle == null) {
              this._labelStyle = new Style();
              // A style created after tracking has begun starts tracking at once, so changes made
              // to it now reach SaveViewState.
              if (this.IsTrackingViewState) {
                  ((IStateManager) this._labelStyle).TrackViewState();
              }
          }
          return this._labelStyle;
      }
  }

    public string LabelText {
      get {
          object text = this.ViewState["DropDownListBoxLabelText"];
          if (text == null) {
              return "DropDownList Label";
          } else {
              return (string) text;
          }
      }
      set {
          this.ViewState["DropDownListBoxLabelText"] = value;
      }
  }

    protected override void Render(HtmlTextWriter writer) {
      // Example: with position Above and text A&B, the output is a label holding A&amp;B, then <br
      // />, then the select. Left puts a single space there instead, and None writes only the
      // list.
      if (this.LabelPosition != AccessibilityControls.LabelPosition.None) {
          writer.AddAttribute(HtmlTextWriterAttribute.For, this.ClientID);
          if (this._labelStyle != null) {
              this._labelStyle.AddAttributesToRender(writer);
          }
          writer.RenderBeginTag(HtmlTextWriterTag.Label);
          writer.Write(HttpUtility.HtmlEncode(this.LabelText));
          writer.RenderEndTag();
          if (this.LabelPosition == AccessibilityControls.LabelPosition.Left) {
              writer.Write(" ");
          } else {
              if (this.LabelPosition == AccessibilityControls.LabelPosition.Above) {
                  writer.Write("<br />");
              }
          }
      }
      base.Render(writer);
  }

    protected override object SaveViewState() {
      object[] state = new object[2];
      state[0] = base.SaveViewState();
      if (this._labelStyle != null) {
          state[1] = ((IStateManager)this._labelStyle).SaveViewState();
      }
      // Returning null when neither part has state keeps the control out of view state.
      if (state[0] == null && state[1] == null) {
          return null;
      } else {
          return state;
      }
  }


    protected override void LoadViewState(object savedState) {
      if (savedState != null) {
          object[] state = (object[]) savedState;
          base.LoadViewState(state[0]);
          // Reading through LabelStyle creates the style if nothing has touched it yet, so saved
          // style state is not dropped.
          if (state[1] != null) {
              ((IStateManager)this.LabelStyle).LoadViewState(state[1]);
          }
      }
  }

    protected override void TrackViewState() {
      if (this._labelStyle != null) {
          ((IStateManager)this._labelStyle).TrackViewState();
      }
      base.TrackViewState();
  }
  }
}
