<%@ Page AutoEventWireup="false" Inherits="AccessibilityTester._Default" %>
<%@ Register TagPrefix="ac" Namespace="AccessibilityControls" Assembly="AccessibilityControls" %>
<html>
<head><title>Accessibility Tester</title></head>
<body>
  <form id="Form1" runat="server">
    <p><ac:AccessibleTextBox id="TextBox1" runat="server" LabelText="Your name" /></p>
    <p>
      <ac:AccessibleDropDownList id="DropDownList1" runat="server" LabelText="Favourite drink" LabelPosition="Above">
        <asp:ListItem>Tea</asp:ListItem>
        <asp:ListItem>Coffee</asp:ListItem>
        <asp:ListItem>Beer</asp:ListItem>
      </ac:AccessibleDropDownList>
    </p>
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
