Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls

Public Class DGTest
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents DataGrid1 As DataGrid
    Protected WithEvents Button1 As Button

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Bind only on the first request. Postbacks restore the grid from view state, which lets
        ' the sort and item events fire.
        If Not Page.IsPostBack Then
            BindData("ProductName")
        End If
    End Sub

    Private Sub BindData(ByVal orderBy As String)
        ' Any old selection is cleared, since after reordering that index would point at another
        ' row.
        DataGrid1.SelectedIndex = -1
        ' Anything other than one column name, optionally in square brackets and optionally
        ' followed by ASC or DESC, falls back to ProductName. For example, "UnitPrice DESC"
        ' passes, but "UnitPrice, ProductID" does not.
        If orderBy Is Nothing OrElse Not Regex.IsMatch(orderBy, "^\[?\w+\]?(\s+(ASC|DESC))?$", RegexOptions.IgnoreCase) Then
            orderBy = "ProductName"
        End If
        Dim sql As String = "SELECT * FROM Products WHERE CategoryID = 1 ORDER BY " & orderBy
        Dim conn As New OleDbConnection
        conn.ConnectionString = ConfigurationManager.AppSettings("NorthwindConnectionString")
        Dim cmd As New OleDbCommand(sql, conn)
        Dim da As New OleDbDataAdapter(cmd)
        Dim ds As New DataSet
        conn.Open()
        Try
            da.Fill(ds)
        Finally
            conn.Close()
        End Try
        DataGrid1.DataSource = ds
        DataGrid1.DataBind()
    End Sub


    Private Sub DataGrid1_SortCommand(ByVal source As Object, ByVal e As DataGridSortCommandEventArgs) Handles DataGrid1.SortCommand
        BindData(e.SortExpression)
    End Sub

    Private Sub DataGrid1_ItemCommand(ByVal source As Object, ByVal e As DataGridCommandEventArgs) Handles DataGrid1.ItemCommand
        If e.CommandName = "Details" Then
            ' ItemIndex is zero-based within the rows as currently sorted.
            Response.Write("<h2>Details button clicked for row " & e.Item.ItemIndex.ToString)
        End If
    End Sub


End Class
