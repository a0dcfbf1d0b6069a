/*
 * Checks that AccessibleTextBox and AccessibleDropDownList write a label before their own tag,
 * with the label's for attribute pointing at the control's ID and its text HTML-encoded.
 * LabelPosition decides whether a space, a line break or no label comes first. The tests also
 * check that LabelStyle is rendered and survives a save and load of view state. Render turns any
 * control into a string and is shared with the grid column tests.
 */
using System.IO;
using System.Web.UI;
using System.Web.UI.WebControls;
using AccessibilityControls;
using Xunit;

public class LabelledControlTests
{
    internal static string Render(Control control)
    {
        StringWriter html = new StringWriter();
        control.RenderControl(new HtmlTextWriter(html));
        return html.ToString();
    }

    [Fact]
    public void TextBoxIsRenderedAfterItsLabel()
    {
        AccessibleTextBox box = new AccessibleTextBox();
        box.ID = "Name";
        // When LabelText is unset, the label defaults to "TextBox Label", and a single space
        // separates it from the input.
        Assert.StartsWith("<label for=\"Name\">TextBox Label</label> <input type=\"text\" name=\"Name\"", Render(box));
        box.LabelText = "Fish & <chips>";
        // The ampersand and angle brackets must come out encoded, so label text cannot inject
        // markup.
        Assert.StartsWith("<label for=\"Name\">Fish &amp; &lt;chips&gt;</label>", Render(box));
    }

    [Fact]
    public void DropDownListIsRenderedAfterItsLabel()
    {
        AccessibleDropDownList list = new AccessibleDropDownList();
        list.ID = "Drink";
        Assert.StartsWith("<label for=\"Drink\">DropDownList Label</label> <select name=\"Drink\"", Render(list));
        list.LabelText = "Tea & <coffee>";
        Assert.StartsWith("<label for=\"Drink\">Tea &amp; &lt;coffee&gt;</label>", Render(list));
    }

    [Theory]
    [InlineData(LabelPosition.Left, "<label for=\"Field\">Field</label> <")]
    [InlineData(LabelPosition.Above, "<label for=\"Field\">Field</label><br /><")]
    [InlineData(LabelPosition.None, "<")]
    public void LabelPositionPlacesTheLabel(LabelPosition position, string start)
    {
        AccessibleTextBox box = new AccessibleTextBox();
        AccessibleDropDownList list = new AccessibleDropDownList();
        box.ID = list.ID = box.LabelText = list.LabelText = "Field";
        box.LabelPosition = list.LabelPosition = position;
        Assert.StartsWith(start + "input", Render(box));
        Assert.StartsWith(start + "select", Render(list));
    }

    class StatefulTextBox : AccessibleTextBox
    {
        public object Save() { return SaveViewState(); }
        /// <summary>
        /// Tracking starts before loading, so changes made after Restore are recorded and returned
        /// by Save.
        /// </summary>
        public void Restore(object state) { TrackViewState(); LoadViewState(state); }
    }

    class StatefulDropDownList : AccessibleDropDownList
    {
        public object Save() { return SaveViewState(); }
        public void Restore(object state) { TrackViewState(); LoadViewState(state); }
    }

    [Fact]
    public void LabelStyleIsRenderedAndKeptInViewState()
    {
        StatefulTextBox box = new StatefulTextBox();
        StatefulDropDownList list = new StatefulDropDownList();
        // Restoring null only turns on tracking, so the CssClass and LabelText set next are kept
        // in the saved state.
        box.Restore(null);
        list.Restore(null);
        box.LabelStyle.CssClass = list.LabelStyle.CssClass = "hint";
        box.LabelText = list.LabelText = "Field";
        StatefulTextBox nextBox = new StatefulTextBox();
        StatefulDropDownList nextList = new StatefulDropDownList();
        // The ID is set only on the new controls, so the for attribute comes from them, while the
        // class and text come from the loaded view state.
        nextBox.ID = nextList.ID = "Field";
        nextBox.Restore(box.Save());
        nextList.Restore(list.Save());
        Assert.StartsWith("<label for=\"Field\" class=\"hint\">Field</label> <input", Render(nextBox));
        Assert.StartsWith("<label for=\"Field\" class=\"hint\">Field</label> <select", Render(nextList));
    }
}
