Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Starts the tester with its start script on a free port, for the tests below.</summary>
Public Class Tester
    Implements IDisposable

    Public ReadOnly Address As String
    Private ReadOnly server As Process

    Public Sub New()
        ' Binding to port 0 makes the system pick a free port; the listener is stopped straight
        ' away so the started server can bind that port itself.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Address = "http://127.0.0.1:" & port & "/"
        ' The start script sits four folders above the test output folder, and it learns the port
        ' from the PORT environment variable.
        Dim start As New ProcessStartInfo("bash", Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../start")))
        start.UseShellExecute = False
        start.EnvironmentVariables("PORT") = port.ToString
        server = Process.Start(start)
        ' The constructor polls up to 60 times, a second apart, and returns at the first page that
        ' downloads.
        For attempt As Integer = 1 To 60
            Try
                Fetch("Default.aspx", "curl/8")
                Return
            Catch ex As WebException
                Threading.Thread.Sleep(1000)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Callers choose the user agent because the pages render the grid differently for it: buttons
    ''' for curl, links for a JavaScript browser.
    ''' </summary>
    Public Function Fetch(ByVal page As String, ByVal userAgent As String) As String
        Using client As New WebClient
            client.Headers(HttpRequestHeader.UserAgent) = userAgent
            Return client.DownloadString(Address & page)
        End Using
    End Function

    ''' <summary>Posts the form of html back as a browser does, with its hidden fields and the
    ''' pressed control's field.</summary>
    Public Function Post(ByVal page As String, ByVal html As String, ByVal name As String, ByVal value As String) As String
        Dim fields As New Specialized.NameValueCollection
        ' Only hidden inputs with attributes in exactly the order type, name, id, value are picked
        ' up; a later field with the same name overwrites an earlier one.
        For Each hidden As Match In Regex.Matches(html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""")
            fields(hidden.Groups(1).Value) = hidden.Groups(2).Value
        Next
        ' The pressed control is added last, so it replaces any hidden field of the same name.
        fields(name) = value
        Using client As New WebClient
            client.Headers(HttpRequestHeader.UserAgent) = "curl/8"
            Return Text.Encoding.UTF8.GetString(client.UploadValues(Address & page, fields))
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The bash process running the start script is killed, then both waits make sure it has
        ' exited before the fixture is gone.
        Process.Start("kill", server.Id.ToString).WaitForExit()
        server.WaitForExit()
    End Sub
End Class

''' <summary>
''' Through the class fixture, all facts here share one Tester, so the server starts once for the
''' whole class.
''' </summary>
Public Class PageTests
    Implements IClassFixture(Of Tester)

    Private ReadOnly tester As Tester

    Public Sub New(ByVal tester As Tester)
        Me.tester = tester
    End Sub

    Private Shared Function Products(ByVal html As String) As String()
        ' A product row is a text cell free of markup followed by a numeric price cell; the names
        ' come back in page order.
        Return (From row As Match In Regex.Matches(html, "<td>([^<&]+)</td><td>[\d.]+</td>") Select row.Groups(1).Value).ToArray()
    End Function

    ''' <summary>Lists, sorts, posts back and shows Details, as a browser without JavaScript does.</summary>
    Private Function UseGrid(ByVal page As String) As String
        Dim html As String = tester.Fetch(page, "curl/8")
        Assert.Equal({"Chai", "Chang", "Ipoh Coffee", "Outback Lager"}, Products(html))
        Assert.Contains("<input type=""submit"" name=""DataGrid1$ctl00$ctl01"" value=""Unit Price"" />", html)
        Assert.Contains("<input type=""submit"" name=""DataGrid1$ctl02$ctl00"" value=""Details"" />", html)

        html = tester.Post(page, html, "DataGrid1$ctl00$ctl01", "Unit Price")
        Dim byPrice As String() = {"Ipoh Coffee", "Chang", "Chai", "Outback Lager"}
        Assert.Equal(byPrice, Products(html))

        ' Posting back through Button1 must keep the price order, which shows the sort survives a
        ' postback.
        html = tester.Post(page, html, "Button1", "Post back")
        Assert.Equal(byPrice, Products(html))

        ' ctl02 is the first data row's Details button, so ctl03 is the second, reported as row 2;
        ' the returned html is the page before this post.
        Assert.Contains("Details button clicked for row 2", tester.Post(page, html, "DataGrid1$ctl03$ctl00", "Details"))
        Return html
    End Function

    <Fact>
    Public Sub DefaultPageListsSortsAndShowsDetails()
        Dim html As String = UseGrid("Default.aspx")
        Assert.Contains("<label for=""TextBox1"">Your name</label> <input type=""text"" name=""TextBox1""", html)
        Assert.Contains("<label for=""DropDownList1"">Favourite drink</label><br /><select name=""DropDownList1""", html)
    End Sub

    <Fact>
    Public Sub DGTestPageListsSortsAndShowsDetails()
        UseGrid("DGTest.aspx")
    End Sub

    <Fact>
    Public Sub BrowserWithJavaScriptGetsLinks()
        ' An Internet Explorer 6 user agent counts as a JavaScript browser, so the grid's controls
        ' render as links and no submit buttons.
        Dim html As String = tester.Fetch("DGTest.aspx", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)")
        Assert.Contains(">Unit Price</a>", html)
        Assert.Contains(">Details</a>", html)
        Assert.DoesNotContain("type=""submit"" name=""DataGrid1", html)
    End Sub
End Class
