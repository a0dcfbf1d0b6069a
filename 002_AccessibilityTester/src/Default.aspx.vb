Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls

Public Class _Default
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents Button1 As Button
    Protected WithEvents DataGrid1 As DataGrid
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

        ' On postbacks the grid is rebuilt from view state, so its sort and item events still
        ' fire. Binding only on the first request avoids rebuilding it before they run.
        If Not Page.IsPostBack Then
            BindData("ProductName")
        End If
    End Sub

    Private Sub BindData(ByVal orderBy As String)
        ' The selection is cleared because a re-sort moves rows, and the old index would then
        ' highlight a different product.
        DataGrid1.SelectedIndex = -1
        ' Only a single column name, optionally in square brackets, optionally followed by ASC or
        ' DESC, is put into the query. For example, "UnitPrice DESC" is used as is, but
        ' "UnitPrice, ProductID" falls back to ProductName.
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
            ' ItemIndex counts from 0 in the current order, so after a sort the same number can
            ' name a different product.
            Response.Write("<h2>Details button clicked for row " & e.Item.ItemIndex.ToString)
        End If
    End Sub
End Class
