' Stand-in for System.Windows.Forms.WebBrowser and the HtmlDocument and HtmlElement it hands out:
' Mono's WebBrowser needs a browser engine that isn't to be had here, so it never loads a page.
' This one fetches the address over HTTP (GET, or POST of a submitted form), keeps the page's text
' as its document, then reports not busy and Complete and raises DocumentCompleted. It runs no
' scripts and draws only the page's plain text. A failed fetch shows its error, as a browser does.
Imports System.Collections.Specialized
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace System.Windows.Forms

    Public Class WebBrowser
        Inherits Control

        Private _url As Uri

        Public Event DocumentCompleted As WebBrowserDocumentCompletedEventHandler

        ''' <summary>Kept only: no scripts run here.</summary>
        Public Property ScriptErrorsSuppressed As Boolean
        Public ReadOnly Property IsBusy As Boolean
        Public ReadOnly Property ReadyState As WebBrowserReadyState = WebBrowserReadyState.Uninitialized
        Public ReadOnly Property Document As HtmlDocument

        Public Property Url As Uri
            Get
                Return _url
            End Get
            Set(value As Uri)
                Fetch(value, Nothing)
            End Set
        End Property

        Public Sub Navigate(urlString As String)
            Fetch(New Uri(urlString), Nothing)
        End Sub

        ''' <summary>Loads the page at url (fields: POSTed as a form); an empty address is a blank page.</summary>
        Friend Sub Fetch(url As Uri, fields As NameValueCollection)
            _url = url
            _IsBusy = True
            _ReadyState = WebBrowserReadyState.Loading
            Dim page As String = ""
            If url IsNot Nothing AndAlso url.OriginalString <> "" Then
                Try
                    Using client As New WebClient()
                        Dim data As Byte() = If(fields Is Nothing, client.DownloadData(url), client.UploadValues(url, fields))
                        Dim charset As Match = Regex.Match(client.ResponseHeaders?("Content-Type") & "", "charset=([\w-]+)")
                        page = If(charset.Success, Encoding.GetEncoding(charset.Groups(1).Value), Encoding.UTF8).GetString(data)
                    End Using
                Catch ex As WebException
                    page = ex.Message
                End Try
            End If
            _Document = New HtmlDocument(Me, page)
            _IsBusy = False
            _ReadyState = WebBrowserReadyState.Complete
            Invalidate()
            RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(url))
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Document IsNot Nothing Then
                TextRenderer.DrawText(e.Graphics, WebUtility.HtmlDecode(Regex.Replace(Document.Body.InnerHtml, "<[^>]*>", "")), Font, ClientRectangle, ForeColor, TextFormatFlags.WordBreak)
            End If
        End Sub
    End Class

    Public NotInheritable Class HtmlDocument
        Private ReadOnly _browser As WebBrowser
        Private ReadOnly _elements As New List(Of HtmlElement)
        Friend ReadOnly Page As String

        Friend Sub New(browser As WebBrowser, page As String)
            _browser = browser
            Me.Page = page
            For Each m As Match In Regex.Matches(page, "<([A-Za-z][\w:-]*)([^>]*)>")
                _elements.Add(New HtmlElement(Me, m.Groups(1).Value, m.Groups(2).Value, m.Index + m.Length))
            Next
        End Sub

        ''' <summary>The body element; a page without one is all body.</summary>
        Public ReadOnly Property Body As HtmlElement
            Get
                Return If(GetElementsByTagName("BODY").FirstOrDefault(), New HtmlElement(Me, "BODY", "", 0))
            End Get
        End Property

        Public Function GetElementById(id As String) As HtmlElement
            Return _elements.FirstOrDefault(Function(e) e.Id = id)
        End Function

        Public Function GetElementsByTagName(tagName As String) As List(Of HtmlElement)
            Return _elements.Where(Function(e) e.TagName.Equals(tagName, StringComparison.OrdinalIgnoreCase)).ToList()
        End Function

        ''' <summary>A click inside a form sends the form's named inputs to its action, by its method (GET or POST).</summary>
        Friend Sub Submit(clicked As HtmlElement)
            Dim form As HtmlElement = _elements.LastOrDefault(Function(e) e.TagName = "FORM" AndAlso e.Start <= clicked.Start)
            If form Is Nothing OrElse form.Start + form.InnerHtml.Length < clicked.Start Then Return
            Dim fields As New NameValueCollection()
            For Each field In _elements.Where(Function(e) e.TagName = "INPUT" AndAlso e.Name <> "" AndAlso e.Start > form.Start AndAlso e.Start <= form.Start + form.InnerHtml.Length)
                fields.Add(field.Name, field.GetAttribute("value"))
            Next
            Dim action As New Uri(_browser.Url, form.GetAttribute("action"))
            If form.GetAttribute("method").Equals("post", StringComparison.OrdinalIgnoreCase) Then
                _browser.Fetch(action, fields)
            Else
                _browser.Fetch(New UriBuilder(action) With {.Query = String.Join("&", fields.AllKeys.Select(Function(k) k & "=" & Uri.EscapeDataString(fields(k))))}.Uri, Nothing)
            End If
        End Sub
    End Class

    Public NotInheritable Class HtmlElement
        Private ReadOnly _document As HtmlDocument
        Private ReadOnly _attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly TagName As String
        ''' <summary>Where its content begins in the page: just after its opening tag.</summary>
        Friend ReadOnly Start As Integer

        Friend Sub New(document As HtmlDocument, tagName As String, attributes As String, start As Integer)
            _document = document
            Me.TagName = tagName.ToUpperInvariant()
            Me.Start = start
            For Each m As Match In Regex.Matches(attributes, "([\w:-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")
                _attributes(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value & m.Groups(3).Value & m.Groups(4).Value)
            Next
        End Sub

        ''' <summary>The page from after its opening tag to its closing tag, or to the page's end.</summary>
        Public ReadOnly Property InnerHtml As String
            Get
                Dim [end] As Integer = _document.Page.IndexOf("</" & TagName, Start, StringComparison.OrdinalIgnoreCase)
                Return _document.Page.Substring(Start, If([end] < 0, _document.Page.Length, [end]) - Start)
            End Get
        End Property

        Public ReadOnly Property Id As String
            Get
                Return GetAttribute("id")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return GetAttribute("name")
            End Get
        End Property

        Public Function GetAttribute(attributeName As String) As String
            Dim value As String = Nothing
            Return If(_attributes.TryGetValue(attributeName, value), value, "")
        End Function

        Public Sub SetAttribute(attributeName As String, value As String)
            _attributes(attributeName) = value
        End Sub

        ''' <summary>No scripts run here: "click" submits the form the element is in; other members do nothing.</summary>
        Public Function InvokeMember(methodName As String) As Object
            If methodName = "click" Then _document.Submit(Me)
            Return Nothing
        End Function
    End Class
End Namespace
