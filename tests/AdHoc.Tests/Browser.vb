Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web

''' <summary>
''' Drives the started host as a browser would: keeps the session cookie, and posts a page's form
''' with its hidden fields, text boxes, text areas, checked boxes and selected options.
''' </summary>
Public Class Browser
    ''' <summary>
    ''' Base address of the host under test. Relative addresses passed to Get and Popup resolve
    ''' against Url, which starts at this host's root.
    ''' </summary>
    Public Const Host As String = "http://127.0.0.1:8080"
    ''' <summary>
    ''' The only session state. Popup hands this same container to the new Browser, so cookies set
    ''' in either window are sent by both.
    ''' </summary>
    Private cookies As New CookieContainer()
    ''' <summary>
    ''' Replaced after each response with the final response URI, after any redirect. Later relative
    ''' Get addresses and form actions then resolve against the page actually shown.
    ''' </summary>
    Public Url As New Uri(Host & "/")
    Public Html As String = ""
    Public ContentType As String = ""
    Public Disposition As String = ""
    Public Body As Byte() = New Byte() {}

    Public Function [Get](ByVal address As String) As Browser
        Return Send(New Uri(Url, address), Nothing)
    End Function

    ''' <summary>Opens address in a new window of the same session, as a popup does.</summary>
    Public Function Popup(ByVal address As String) As Browser
        ' The popup shares the cookie container and starts from this page's Url. Its own Html and
        ' Body are separate, so loading the popup leaves this page's state unchanged.
        Return New Browser With {.cookies = cookies, .Url = Url}.Get(address)
    End Function

    ''' <summary>Posts the page's form; each (name, value) pair replaces the fields of that name.</summary>
    Public Function Post(ByVal ParamArray pairs As String()) As Browser
        Dim form As New List(Of KeyValuePair(Of String, String))
        ' The select pattern is non-greedy, so each match stops at the first closing select tag. A
        ' textarea match captures its content up to its closing tag.
        For Each m As Match In Regex.Matches(Html, "<input\s[^>]*>|<select\s.*?</select>|<textarea\s[^>]*>.*?</textarea>", RegexOptions.Singleline)
            Dim tag As String = m.Value
            Dim name As String = Attribute(tag, "name")
            Dim type As String = Attribute(tag, "type")
            ' Fields without a double-quoted name attribute are never posted.
            If name Is Nothing Then Continue For
            If tag.StartsWith("<select") Then
                ' Posts the first option marked selected, otherwise the first option in the list.
                ' The value comes only from the value attribute.
                Dim opt As Match = Regex.Match(tag, "<option[^>]*selected[^>]*>")
                If Not opt.Success Then opt = Regex.Match(tag, "<option[^>]*>")
                If opt.Success Then form.Add(New KeyValuePair(Of String, String)(name, Attribute(opt.Value, "value")))
            ElseIf tag.StartsWith("<textarea") Then
                ' Leading CR and LF characters are trimmed before decoding, so a line break right
                ' after the opening tag is not posted.
                form.Add(New KeyValuePair(Of String, String)(name, HttpUtility.HtmlDecode(Regex.Match(tag, ">(.*)</textarea>", RegexOptions.Singleline).Groups(1).Value.TrimStart(ControlChars.Cr, ControlChars.Lf))))
            ElseIf type = "hidden" OrElse type = "text" OrElse (type = "checkbox" AndAlso tag.Contains("checked")) Then
                ' A checked box without a value attribute posts "on".
                form.Add(New KeyValuePair(Of String, String)(name, If(Attribute(tag, "value"), "on")))
            End If
        Next
        ' All removals run before any additions. Because of that, a name given twice keeps both
        ' values: ("a","1","a","2") posts a=1&a=2. A single combined loop would delete the first
        ' one again. The pairs array must hold an even count, or pairs(i + 1) throws.
        For i As Integer = 0 To pairs.Length - 1 Step 2
            Dim key As String = pairs(i)
            form.RemoveAll(Function(f) f.Key = key)
        Next
        For i As Integer = 0 To pairs.Length - 1 Step 2
            form.Add(New KeyValuePair(Of String, String)(pairs(i), pairs(i + 1)))
        Next
        Dim data As String = String.Join("&", form.Select(Function(f) HttpUtility.UrlEncode(f.Key) & "=" & HttpUtility.UrlEncode(f.Value)))
        ' Posts to the action of the first form tag, resolved against the current Url. The body
        ' keeps the scraped fields first and the overrides last.
        Return Send(New Uri(Url, Attribute(Regex.Match(Html, "<form[^>]*>").Value, "action")), data)
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        ' Matches only whitespace, the name, then a double-quoted value. The name goes into the
        ' pattern unescaped. A missing attribute returns Nothing.
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, HttpUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    Private Function Send(ByVal address As Uri, ByVal data As String) As Browser
        Dim request As HttpWebRequest = CType(WebRequest.Create(address), HttpWebRequest)
        request.CookieContainer = cookies
        If data IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(data)
            Using s As Stream = request.GetRequestStream()
                s.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = CType(request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Using r As New StreamReader(ex.Response.GetResponseStream())
                Throw New Exception(address.ToString() & " failed: " & Regex.Replace(r.ReadToEnd(), "<[^>]*>", " "))
            End Using
        End Try
        Using response
            Using content As New MemoryStream()
                ' The whole body is buffered first. Binary downloads stay intact in Body, while
                ' Html is the UTF-8 reading of the same bytes.
                response.GetResponseStream().CopyTo(content)
                Body = content.ToArray()
            End Using
            Url = response.ResponseUri
            ContentType = response.ContentType
            Disposition = If(response.Headers("Content-Disposition"), "")
            Html = Encoding.UTF8.GetString(Body)
        End Using
        ' Returns the same instance, which has been updated in place. Calls chain, and any earlier
        ' reference to this Browser sees the new page too.
        Return Me
    End Function

    ''' <summary>The text inside the element with this id.</summary>
    Public Function Text(ByVal id As String) As String
        ' Takes the first element whose id matches exactly and returns only its text up to the
        ' next tag. With no match it returns an empty string.
        Return HttpUtility.HtmlDecode(Regex.Match(Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value).Trim()
    End Function
End Class
