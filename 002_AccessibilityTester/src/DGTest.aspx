<%@ Page AutoEventWireup="false" Inherits="AccessibilityTester.DGTest" %>
<%@ Register TagPrefix="ac" Namespace="AccessibilityControls" Assembly="AccessibilityControls" %>
<html>
<head><title>DataGrid Test</title></head>
<body>
  <form id="Form1" runat="server">
    <asp:DataGrid id="DataGrid1" runat="server" AllowSorting="True" AutoGenerateColumns="False">
      <Columns>
        <ac:AccessibleBoundColumn DataField="ProductName" HeaderText="Product" SortExpression="ProductName" />
        <ac:AccessibleBoundColumn DataField="UnitPrice" HeaderText="Unit Price" SortExpression="UnitPrice DESC" DataFormatString="{0:0.00}" />
        <ac:AccessibleButtonColumn CommandName="Details" Text="Details" />
      </Columns>
    </asp:DataGrid>
    <asp:Button id="Button1" runat="server" Text="Post back" />
  </form>
</body>
</html>
