' Stand-in for the weather feed host that the program downloads from: the city search, the local
' weather of a city and the alert texts, answered from FeedData.xml beside it. It runs on this
' machine as "mono FeedStub.exe [port]" (8731 by default), and the program reaches it through
' http_proxy=http://127.0.0.1:port, with its own URLs unchanged. Any other path gets 404.
Imports System.Net
Imports System.Text
Imports System.Xml

Module FeedStub

    Private ReadOnly data As New XmlDocument

    Sub Main(ByVal args() As String)
        Dim port As String = If(args.Length > 0, args(0), "8731")
        data.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FeedData.xml"))
        Dim listener As New HttpListener
        ' A prefix with "*" takes the proxy form of a request, whatever host it names.
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Console.WriteLine("Feed stand-in listening on port " & port)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim text As String = Answer(context.Request)
            If text Is Nothing Then
                context.Response.StatusCode = 404
                text = "Not found"
            End If
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(text)
            context.Response.ContentType = "text/xml"
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' The answer to one request, or Nothing for 404.
    ''' </summary>
    Private Function Answer(ByVal request As HttpListenerRequest) As String
        Dim query = request.QueryString
        Dim path As String = request.Url.AbsolutePath

        If path = "/search/search" Then
            Dim result As New StringBuilder("<search ver=""3.0"">")
            For Each city As XmlElement In data.SelectNodes("/feed/city")
                If city.GetAttribute("name").IndexOf(query("where"), StringComparison.OrdinalIgnoreCase) >= 0 Then
                    result.Append("<loc id=""" & city.GetAttribute("code") & """ type=""1"">" & System.Security.SecurityElement.Escape(city.GetAttribute("name")) & "</loc>")
                End If
            Next
            Return result.Append("</search>").ToString()

        ElseIf path.StartsWith("/weather/local/") Then
            Dim city As XmlElement = Find("city", "code", path.Substring(15))
            ' An unknown code gets a location without its name.
            If city Is Nothing Then Return "<weather ver=""2.0""><loc></loc></weather>"
            Dim result As New StringBuilder("<weather ver=""2.0"">")
            result.Append(city("loc").OuterXml)
            If city("swa") IsNot Nothing Then result.Append(city("swa").OuterXml)
            If query("cc") IsNot Nothing Then result.Append(city("cc").OuterXml)
            result.Append(Block(city("dayf"), query("dayf")))
            result.Append(Block(city("hbhf"), query("hbhf")))
            result.Append(Block(city("dayd"), query("dayd")))
            Return result.Append("</weather>").ToString()

        ElseIf path = "/weather/alerts" Then
            Dim alert As XmlElement = Find("alert", "id", query("alertId"))
            If alert Is Nothing Then Return Nothing
            Return "<alerts><alert><![CDATA[" & vbLf & alert.InnerText & vbLf & "]]></alert></alerts>"
        End If

        Return Nothing
    End Function

    Private Function Find(ByVal name As String, ByVal attribute As String, ByVal value As String) As XmlElement
        For Each element As XmlElement In data.SelectNodes("/feed/" & name)
            If element.GetAttribute(attribute) = value Then Return element
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A block with its first count days or hours (its other children kept), or "" when the
    ''' request asks for none.
    ''' </summary>
    Private Function Block(ByVal whole As XmlElement, ByVal asked As String) As String
        Dim count As Integer = CInt(Val(asked))
        If count <= 0 Then Return ""
        Dim result As New StringBuilder("<" & whole.Name & ">")
        Dim taken As Integer = 0
        For Each child As XmlNode In whole.ChildNodes
            If child.Name = "day" OrElse child.Name = "hour" Then
                If taken = count Then Continue For
                taken += 1
            End If
            result.Append(child.OuterXml)
        Next
        Return result.Append("</" & whole.Name & ">").ToString()
    End Function

End Module
