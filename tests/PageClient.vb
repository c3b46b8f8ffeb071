Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Web

'Opens the page over HTTP and posts its form back as a browser does (full postbacks, one session)
Public Class PageClient
    ''' <summary>
    ''' The tests expect the site to be listening at this local address.
    ''' </summary>
    Public Const Site As String = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' The cookie container keeps the session cookie, so every request shares one server session
    ''' and its Session values.
    ''' </summary>
    ReadOnly Client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    Public Html As String

    Public Sub New()
        ' The first GET stores the page's initial render, which the first Post reads its fields
        ' from.
        Html = [Get]("Frm_Report_Transfer_Receipt.aspx")
    End Sub

    Public Function [Get](ByVal Page As String) As String
        ' Result blocks until the response has been read.
        Return Client.GetStringAsync(Site & Page).Result
    End Function

    Shared Function Attr(ByVal Tag As String, ByVal Name As String) As String
        ' Only double-quoted attributes with whitespace before them are read, and the value is
        ' HTML-decoded, so value="a&amp;b" gives "a&b". A missing attribute gives Nothing.
        Dim m As Match = Regex.Match(Tag, "\s" & Name & "=""([^""]*)""")
        Return If(m.Success, HttpUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    'The fields a browser posts: enabled inputs other than buttons, checked radios, each list's selected option
    Function Fields() As Dictionary(Of String, String)
        Dim f As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim Type As String = Attr(m.Value, "type")
            ' Unnamed and disabled inputs are left out, and so are unchecked radios. Buttons are
            ' left out as well, because a browser sends a button only when it is clicked, which
            ' Post adds itself.
            If Attr(m.Value, "name") Is Nothing OrElse Attr(m.Value, "disabled") IsNot Nothing OrElse Type = "submit" OrElse Type = "image" OrElse (Type = "radio" AndAlso Attr(m.Value, "checked") Is Nothing) Then Continue For
            f(Attr(m.Value, "name")) = If(Attr(m.Value, "value"), "")
        Next
        For Each m As Match In Regex.Matches(Html, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            If Attr(m.Groups(1).Value, "disabled") IsNot Nothing Then Continue For
            Dim Opts As MatchCollection = Regex.Matches(m.Groups(2).Value, "<option[^>]*>")
            Dim Chosen As String = Nothing
            For Each o As Match In Opts
                ' The first option is the default until a selected one is found, and the loop
                ' stops at that one.
                If Chosen Is Nothing OrElse Attr(o.Value, "selected") IsNot Nothing Then Chosen = Attr(o.Value, "value")
                If Attr(o.Value, "selected") IsNot Nothing Then Exit For
            Next
            ' A list with no options posts nothing.
            If Chosen IsNot Nothing Then f(Attr(m.Groups(1).Value, "name")) = Chosen
        Next
        Return f
    End Function

    'Posts the form with Changes (name, value, ...) applied; Target is a list that posts back, a button, or a grid with Argument
    Public Sub Post(ByVal Target As String, ByVal Argument As String, ByVal ParamArray Changes() As String)
        Dim f As Dictionary(Of String, String) = Fields()
        ' Changes are applied after the read fields, so they override what the page showed.
        For i As Integer = 0 To Changes.Length - 2 Step 2
            f(Changes(i)) = Changes(i + 1)
        Next
        ' A clicked button posts its own name with any value and an empty event target. A list or
        ' grid target is named in __EVENTTARGET instead.
        If Target.StartsWith("Btn") Then
            f(Target) = "x"
            Target = ""
        End If
        f("__EVENTTARGET") = Target
        f("__EVENTARGUMENT") = Argument
        ' Every post goes to the report page, whichever page was last fetched.
        Dim Response = Client.PostAsync(Site & "Frm_Report_Transfer_Receipt.aspx", New FormUrlEncodedContent(f)).Result
        Html = Response.Content.ReadAsStringAsync().Result
        Assert.Equal(HttpStatusCode.OK, Response.StatusCode)
    End Sub

    Public Sub Click(ByVal Button As String, ByVal ParamArray Changes() As String)
        Post(Button, "", Changes)
    End Sub

    'Texts of a list's options
    Public Function Options(ByVal Name As String) As String()
        Dim m As Match = Regex.Match(Html, "<select[^>]*name=""" & Name & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
        ' Returns the decoded option texts in page order, and an empty array when no list has that
        ' name.
        Return (From o As Match In Regex.Matches(m.Groups(1).Value, "<option[^>]*>([^<]*)</option>") Select HttpUtility.HtmlDecode(o.Groups(1).Value)).ToArray()
    End Function

    Public Function Tag(ByVal Id As String) As String
        ' Gives the first opening tag that carries that id, or an empty string.
        Return Regex.Match(Html, "<[a-z]+[^>]*id=""" & Id & """[^>]*>").Value
    End Function

    Public Function Text(ByVal Id As String) As String
        ' Takes the text from after the tag up to the next '<', so an element with nested markup
        ' gives an empty string.
        Return HttpUtility.HtmlDecode(Regex.Match(Html, "id=""" & Id & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function
End Class
