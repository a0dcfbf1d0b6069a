/*
 * Base grid column that, for a sortable header on a browser without JavaScript, puts a real submit
 * button in the cell in place of the base header rendering, so sorting still posts back. Every
 * other cell, and every other case, falls through to DataGridColumn.InitializeCell.
 */
using System.Web.UI.WebControls;
using System.Web;

namespace AccessibilityControls

{
    public class AccessibleDataGridColumn : DataGridColumn
    {
        public AccessibleDataGridColumn()
        {
        }

        public override void InitializeCell(TableCell cell,
                                   int columnIndex,
                                   ListItemType itemType)
                    {

                    // Sorting applies only when the column has an owning grid with AllowSorting on
                    // and a non-empty SortExpression.
                    bool allowsorting= Owner != null && Owner.AllowSorting && 
                                       SortExpression.Length > 0;

                    bool jsEnabled = (HttpContext.Current != null && 
                                      HttpContext.Current.Request.Browser.JavaScript);



                    if (allowsorting && !(jsEnabled) &&
                        itemType == ListItemType.Header && 
                        !DesignMode)
                    {
                        // An ImageButton is used when a header image is set, with the header text
                        // as its alternate text; otherwise a text Button is used.
                        if (HeaderImageUrl.Length > 0)
                        {
                            // create image button with image url and command.
                            ImageButton ib = new ImageButton();
                            ib.AlternateText = HeaderText;
                            ib.ImageUrl = HeaderImageUrl;
                            // The DataGrid treats a bubbled "Sort" command as a sort request and
                            // hands the argument on as the sort expression. CausesValidation is
                            // off so that sorting does not run page validators.
                            ib.CommandName = "Sort";
                            ib.CommandArgument = SortExpression;
                            ib.CausesValidation = false;
                            // add to cell
                            cell.Controls.Add(ib);
                        }
                        else
                        {
                            // create button with text
                            Button sortButton = new Button();
                            sortButton.Text = HeaderText;
                            sortButton.CommandName = "Sort";
                            sortButton.CommandArgument = SortExpression;
                            sortButton.CausesValidation = false;
                            cell.Controls.Add(sortButton);
                        }

                    } else {

                        // add everything else
                        base.InitializeCell(cell, columnIndex, itemType);

                    }

                  
                }

    }

}
