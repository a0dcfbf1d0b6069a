/*
 * Checks that the accessible grid columns render sort headers and row buttons as submit buttons by
 * default, and as links when the request's browser reports JavaScript. Bind builds and data-binds
 * a small two-row grid, and Header reaches into its header row. WithJavaScript installs a fake
 * HttpContext only for the length of one delegate. The tests render through
 * LabelledControlTests.Render, then raise postback events directly on header or cell controls to
 * check the SortCommand and ItemCommand events.
 */
using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using AccessibilityControls;
using Xunit;

public class GridColumnTests
{
    /// <summary>
    /// Builds a sorting-enabled grid over two rows, Chai at 18 and Chang at 19.5, and binds it so
    /// the header and item controls exist before any test inspects them.
    /// </summary>
    static DataGrid Bind(params DataGridColumn[] columns)
    {
        DataTable products = new DataTable();
        products.Columns.Add("ProductName");
        products.Columns.Add("UnitPrice", typeof(decimal));
        products.Rows.Add("Chai", 18m);
        products.Rows.Add("Chang", 19.5m);
        DataGrid grid = new DataGrid();
        grid.ID = "Grid";
        grid.AllowSorting = true;
        // With auto-generation off, the grid holds only the passed columns, so the index given to
        // Header matches the argument order.
        grid.AutoGenerateColumns = false;
        foreach (DataGridColumn column in columns)
            grid.Columns.Add(column);
        grid.DataSource = products;
        grid.DataBind();
        return grid;
    }

    static Control Header(DataGrid grid, int column)
    {
        // The grid's first child is its table, and that table's first row is the header, so the
        // column index picks a header cell.
        return grid.Controls[0].Controls[0].Controls[column];
    }

    /// <summary>
    /// Runs the test while HttpContext.Current holds a request whose browser capabilities report
    /// javascript as true; the finally block resets it to null so later tests see no context.
    /// </summary>
    static void WithJavaScript(Action test)
    {
        HttpRequest request = new HttpRequest("", "http://localhost/", "");
        request.Browser = new HttpBrowserCapabilities();
        request.Browser.Capabilities = new Hashtable { { "javascript", "true" } };
        HttpContext.Current = new HttpContext(request, new HttpResponse(TextWriter.Null));
        try { test(); } finally { HttpContext.Current = null; }
    }

    static AccessibleBoundColumn Column(string field, string sortExpression)
    {
        AccessibleBoundColumn column = new AccessibleBoundColumn();
        column.DataField = column.HeaderText = field;
        column.SortExpression = sortExpression;
        return column;
    }

    [Fact]
    public void SortableHeaderIsASubmitButtonThatSortsTheGrid()
    {
        DataGrid grid = Bind(Column("UnitPrice", "UnitPrice DESC"));
        string sorted = null;
        grid.SortCommand += delegate(object source, DataGridSortCommandEventArgs e) { sorted = e.SortExpression; };
        // With no current HttpContext, a sortable header renders as a submit button that carries
        // the header text as its value.
        Assert.Contains("<td><input type=\"submit\" name=\"Grid$ctl00$ctl00\" value=\"UnitPrice\" /></td>", LabelledControlTests.Render(grid));
        ((IPostBackEventHandler)Header(grid, 0).Controls[0]).RaisePostBackEvent("");
        Assert.Equal("UnitPrice DESC", sorted);
    }

    [Fact]
    public void HeaderFollowsImageSortExpressionAndJavaScript()
    {
        AccessibleBoundColumn image = Column("UnitPrice", "UnitPrice");
        image.HeaderImageUrl = "price.gif";
        // The second column has an empty sort expression, so its header must render as plain text
        // with no button.
        DataGrid grid = Bind(image, Column("ProductName", ""));
        ImageButton button = Assert.IsType<ImageButton>(Header(grid, 0).Controls[0]);
        // The image header uses the header text as alternate text, and it sends a Sort command
        // whose argument is the sort expression.
        Assert.Equal(new[] { "UnitPrice", "price.gif", "Sort", "UnitPrice" }, new[] { button.AlternateText, button.ImageUrl, button.CommandName, button.CommandArgument });
        Assert.Equal("<td>ProductName</td>", LabelledControlTests.Render(Header(grid, 1)));
        // The grid is bound inside the JavaScript context, because the header control is chosen at
        // bind time.
        WithJavaScript(delegate { Assert.IsAssignableFrom<LinkButton>(Header(Bind(Column("UnitPrice", "UnitPrice")), 0).Controls[0]); });
    }

    [Fact]
    public void BoundColumnShowsFormattedField()
    {
        AccessibleBoundColumn price = Column("UnitPrice", "UnitPrice");
        // The format is applied to each cell, so 18 renders as "18.00" and 19.5 as "19.50".
        price.DataFormatString = "{0:0.00}";
        string html = LabelledControlTests.Render(Bind(Column("ProductName", "ProductName"), price));
        Assert.Contains("<td>Chai</td><td>18.00</td>", html);
        Assert.Contains("<td>Chang</td><td>19.50</td>", html);
    }

    /// <summary>
    /// Builds a button column whose text is formatted from ProductName, for example "Details of
    /// Chai".
    /// </summary>
    static AccessibleButtonColumn Details()
    {
        AccessibleButtonColumn details = new AccessibleButtonColumn();
        details.CommandName = "Details";
        details.DataTextField = "ProductName";
        details.DataTextFormatString = "Details of {0}";
        return details;
    }

    [Fact]
    public void ButtonColumnHasPushButtonsThatRaiseItemCommand()
    {
        DataGrid grid = Bind(Details());
        string command = null;
        grid.ItemCommand += delegate(object source, DataGridCommandEventArgs e) { command = e.CommandName + " " + e.Item.ItemIndex; };
        Assert.Contains("<input type=\"submit\" name=\"Grid$ctl02$ctl00\" value=\"Details of Chang\" />", LabelledControlTests.Render(grid));
        ((IPostBackEventHandler)grid.Items[1].Cells[0].Controls[0]).RaisePostBackEvent("");
        Assert.Equal("Details 1", command);
    }

    [Fact]
    public void ButtonColumnKeepsLinksWithJavaScript()
    {
        // When bound under the JavaScript context, the row button stays a LinkButton rather than a
        // submit button.
        WithJavaScript(delegate { Assert.IsAssignableFrom<LinkButton>(Bind(Details()).Items[0].Cells[0].Controls[0]); });
    }
}
