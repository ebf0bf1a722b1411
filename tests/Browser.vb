Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A browser without scripts on the running site: it signs in through the stand-in, opens the page
''' and posts it back as a click on one of its buttons, with the page's own fields.</summary>
Public Class Browser
    Public Const Site As String = "http://127.0.0.1:8080/"
    Public Const Page As String = "IP_OPBillsTransfer.aspx"
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(Site)}
    Public Property Html As String
    Public Property Address As Uri
    ''' <summary>Whether Click posts as the page's UpdatePanel does (an async postback) rather than as a whole form.</summary>
    Public Property Async As Boolean

    Public Function Open(ByVal path As String) As String
        Return Take(client.GetAsync(path).Result)
    End Function

    ''' <summary>Opens the page, is sent to the sign-in, signs in and is sent back.</summary>
    Public Function SignIn(Optional ByVal hoCode As String = "H1", Optional ByVal path As String = Page) As String
        Open(path)
        Dim form As New Dictionary(Of String, String) From {{"UserCode", "U1"}, {"HoCode", hoCode}, {"IpCounter", "C1"}}
        Return Take(client.PostAsync(Address, New FormUrlEncodedContent(form)).Result)
    End Function

    ''' <summary>Posts the page back as a click on the button; values are pairs of a field's name and its value.</summary>
    Public Function Click(ByVal button As String, ByVal ParamArray values() As String) As String
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim type As String = Attribute(input.Value, "type"), name As String = Attribute(input.Value, "name")
            If name <> "" AndAlso (type = "hidden" OrElse type = "text") Then fields(name) = WebUtility.HtmlDecode(Attribute(input.Value, "value"))
        Next
        For i As Integer = 0 To values.Length - 1 Step 2
            fields(values(i)) = values(i + 1)
        Next
        fields(button) = button
        client.DefaultRequestHeaders.Remove("X-MicrosoftAjax")
        If Async Then
            fields("ScriptManager1") = "UpdatePanel1|" & button
            fields("__ASYNCPOST") = "true"
            client.DefaultRequestHeaders.Add("X-MicrosoftAjax", "Delta=true")
        End If
        Dim action As String = WebUtility.HtmlDecode(Attribute(Regex.Match(Html, "<form\b[^>]*>").Value, "action"))
        Return Take(client.PostAsync(New Uri(Address, action), New FormUrlEncodedContent(fields)).Result)
    End Function

    ''' <summary>The name of the box that ticks the list's row of that number (data-slno).</summary>
    Public Function Box(ByVal slNo As String) As String
        Return Regex.Match(Html, "data-slno=['""]" & slNo & "['""][\s\S]*?name=""([^""]+\$cb\w+)""").Groups(1).Value
    End Function

    ''' <summary>The name of the n-th box of that ID.</summary>
    Public Function Box(ByVal id As String, ByVal n As Integer) As String
        Return Regex.Matches(Html, "name=""([^""]+\$" & id & ")""")(n).Groups(1).Value
    End Function

    ''' <summary>The text of the page's span, or the value of its field, of that ID.</summary>
    Public Function Text(ByVal id As String) As String
        Dim span As Match = Regex.Match(Html, "<span id=""" & id & """>([^<]*)</span>")
        If span.Success Then Return span.Groups(1).Value
        Return WebUtility.HtmlDecode(Attribute(Regex.Match(Html, "<input\b[^>]*\bid=""" & id & """[^>]*>").Value, "value"))
    End Function

    ''' <summary>The rows of the table of that ID, each as the text of its first cell that has one.</summary>
    Public Function Rows(ByVal table As String) As List(Of String)
        Dim body As String = Regex.Match(Html, "id=""" & table & """[\s\S]*?<tbody>([\s\S]*?)</tbody>").Groups(1).Value
        Return Regex.Matches(body, "<tr[\s\S]*?</tr>").Cast(Of Match)().
            Select(Function(row) Regex.Replace(row.Value, "<[^>]*>", " ").Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries)(0)).ToList()
    End Function

    Private Function Take(ByVal response As HttpResponseMessage) As String
        Address = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Assert.True(response.IsSuccessStatusCode, Html)
        Return Html
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Return Regex.Match(tag, "\b" & name & "=""([^""]*)""").Groups(1).Value
    End Function
End Class
