' Stand-in browser engine for Mono's WebBrowser control, not a real browser: Debian's Mono has none. It
' fetches a page with WebClient (https as http, through the http_proxy setting), raises the load events
' and answers the DOM calls that PageScraperForm makes from the page's markup. It runs no script.
' It also supplies HtmlElement.Focus, which Mono 6.8 leaves unimplemented: a Harmony prefix hands it
' to the engine's element.
Namespace Mono.WebKit

    ''' <summary>
    ''' The class Mono creates; its attribute hands back an Engine proxy in its place, since Visual Basic
    ''' cannot implement IWebBrowser (an event of it returns a value).
    ''' </summary>
    <EngineProxy()>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class EngineProxyAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(ByVal serverType As Type) As MarshalByRefObject
            Return New Engine(serverType).GetTransparentProxy()
        End Function
    End Class

    ''' <summary>
    ''' A proxy that stands for any interface and answers its calls by name; a call it does not answer
    ''' returns the default of its return type.
    ''' </summary>
    Public MustInherit Class Stand
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Protected Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

        Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return True
        End Function

        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            If TypeOf msg Is IConstructionCallMessage Then
                Return System.Runtime.Remoting.Services.EnterpriseServicesHelper.CreateConstructionReturnMessage(msg, GetTransparentProxy())
            End If
            Dim c As IMethodCallMessage = msg
            Dim result As Object = Answer(c.MethodName, c.InArgs)
            Dim type As Type = CType(c.MethodBase, System.Reflection.MethodInfo).ReturnType
            If result Is Nothing AndAlso type.IsValueType AndAlso type IsNot GetType(Void) Then result = Activator.CreateInstance(type)
            Return New ReturnMessage(result, Nothing, 0, c.LogicalCallContext, c)
        End Function

        Protected MustOverride Function Answer(ByVal name As String, ByVal args() As Object) As Object
    End Class

    ''' <summary>
    ''' The engine and its navigation object: Go loads a page and raises LoadStarted, LoadCommited and
    ''' LoadFinished, as the WebBrowser control expects.
    ''' </summary>
    Public Class Engine
        Inherits Stand
        Private ReadOnly handlers As New Dictionary(Of String, [Delegate])
        Private document As Object

        ''' <summary>
        ''' Patches HtmlElement.Focus once, when Mono first creates the engine.
        ''' </summary>
        Shared Sub New()
            Dim focus As Reflection.MethodInfo = GetType(System.Windows.Forms.HtmlElement).GetMethod("Focus")
            Call New HarmonyLib.Harmony("mono-webkit").Patch(focus, New HarmonyLib.HarmonyMethod(GetType(Engine), "FocusElement"))
        End Sub

        ''' <summary>
        ''' The prefix for HtmlElement.Focus: focuses the control's element in the engine; False skips
        ''' Mono's throwing original.
        ''' </summary>
        Private Shared Function FocusElement(ByVal ___element As IElement) As Boolean
            ___element.Focus()
            Return False
        End Function

        Public Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub

        Protected Overrides Function Answer(ByVal name As String, ByVal args() As Object) As Object
            If name.StartsWith("add_") Then handlers(name.Substring(4)) = args(0)
            Select Case name
                Case "Load" : Return True
                Case "get_Navigation" : Return GetTransparentProxy()
                Case "get_Document" : Return document
                Case "Go" : If TypeOf args(0) Is String Then Go(args(0))
            End Select
            Return Nothing
        End Function

        Public Sub Go(ByVal url As String)
            Dim html As String = "<html><head></head><body></body></html>"
            If url = "" Then url = "about:blank"
            If Not url.Contains(":") Then url = "http://" & url
            Raise("LoadStarted", New LoadStartedEventArgs(url, ""))
            If url <> "about:blank" Then
                Try
                    Using client As New System.Net.WebClient()
                        client.Encoding = System.Text.Encoding.UTF8
                        html = client.DownloadString(Regex.Replace(url, "^https:", "http:"))
                    End Using
                Catch ex As System.Exception
                    html = "<html><body><p>" & System.Net.WebUtility.HtmlEncode(ex.Message) & "</p></body></html>"
                End Try
            End If
            Raise("LoadCommited", New LoadCommitedEventArgs(url))
            document = New Document(New Page With {.Engine = Me, .Url = url, .Html = html}, Nothing).GetTransparentProxy()
            Raise("LoadFinished", New LoadFinishedEventArgs(url))
        End Sub

        Private Sub Raise(ByVal name As String, ByVal e As EventArgs)
            If handlers.ContainsKey(name) Then handlers(name).DynamicInvoke(GetTransparentProxy(), e)
        End Sub
    End Class

    ''' <summary>
    ''' A loaded page: its engine, address and markup, and the element that has the focus.
    ''' </summary>
    Public Class Page
        Public Engine As Engine
        Public Url, Html As String
        Public Active As Object
    End Class

    ''' <summary>
    ''' The document; as an element's Owner it also knows that element, so that the "click()" which
    ''' InvokeMember hands it follows the element's link. Any other script is printed, not run.
    ''' </summary>
    Public Class Document
        Inherits Stand
        Private ReadOnly page As Page, target As Element

        Public Sub New(ByVal page As Page, ByVal target As Element)
            MyBase.New(GetType(IDocument))
            Me.page = page
            Me.target = target
        End Sub

        Protected Overrides Function Answer(ByVal name As String, ByVal args() As Object) As Object
            Select Case name
                Case "get_Url" : Return page.Url
                Case "get_Active" : Return page.Active
                Case "get_DocumentElement" : Return New Element(page, 0, page.Html).GetTransparentProxy()
                Case "GetElementsByTagName" : Return Element.Find(page, 0, page.Html, args(0))
                Case "InvokeScript"
                    If target IsNot Nothing And args(0) = "eval ('click()');" Then
                        target.Click()
                    Else
                        Console.WriteLine(args(0))
                    End If
                    Return ""
            End Select
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' An element: its markup from the start tag to the matching end tag, found at start in the page.
    ''' </summary>
    Public Class Element
        Inherits Stand
        Private ReadOnly page As Page, start As Integer, outer As String

        Public Sub New(ByVal page As Page, ByVal start As Integer, ByVal outer As String)
            MyBase.New(GetType(IElement))
            Me.page = page
            Me.start = start
            Me.outer = outer
        End Sub

        Protected Overrides Function Answer(ByVal name As String, ByVal args() As Object) As Object
            Select Case name
                Case "get_OuterHTML" : Return outer
                Case "GetAttribute" : Return Attribute(outer, args(0))
                Case "GetElementsByTagName" : Return Find(page, start, outer, args(0))
                Case "Focus" : page.Active = GetTransparentProxy()
                Case "get_Owner" : Return New Document(page, Me).GetTransparentProxy()
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Follows the element's own link, or that of the anchor around it.
        ''' </summary>
        Public Sub Click()
            Dim href As String = Attribute(outer, "href")
            Dim before As String = page.Html.Substring(0, start).ToLower()
            Dim anchor As Integer = before.LastIndexOf("<a ")
            If href = "" And anchor >= 0 AndAlso before.IndexOf("</a>", anchor) < 0 Then href = Attribute(page.Html.Substring(anchor), "href")
            If href <> "" Then page.Engine.Go(New Uri(New Uri(page.Url), href).ToString())
        End Sub

        ''' <summary>
        ''' The elements named tag inside html (which starts at offset in the page), not counting an
        ''' element that html itself starts with; an empty name finds none.
        ''' </summary>
        Public Shared Function Find(ByVal page As Page, ByVal offset As Integer, ByVal html As String, ByVal tag As String) As Object
            Dim items As New List(Of Object)
            Dim depth As Integer
            Dim tags As New Regex("<(/?)" & tag & "\b[^>]*>", RegexOptions.IgnoreCase)
            If tag <> "" Then
                For Each m As Match In New Regex("<" & tag & "\b[^>]*>", RegexOptions.IgnoreCase).Matches(html, If(offset = 0, 0, 1))
                    Dim outer As String = m.Value
                    depth = 1
                    For Each t As Match In tags.Matches(html, m.Index + m.Length)
                        depth = depth + If(t.Groups(1).Value = "", 1, -1)
                        If depth = 0 Then
                            outer = html.Substring(m.Index, t.Index + t.Length - m.Index)
                            Exit For
                        End If
                    Next
                    items.Add(New Element(page, offset + m.Index, outer).GetTransparentProxy())
                Next
            End If
            Return New Collection(items).GetTransparentProxy()
        End Function

        ''' <summary>
        ''' The value of the named attribute in the start tag of markup, decoded; "" when it is absent.
        ''' </summary>
        Public Shared Function Attribute(ByVal markup As String, ByVal name As String) As String
            Dim found As Match = Regex.Match(Regex.Match(markup, "^<[^>]*>").Value, "\s" & name & "\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]*))", RegexOptions.IgnoreCase)
            Return System.Net.WebUtility.HtmlDecode(found.Groups(1).Value & found.Groups(2).Value & found.Groups(3).Value)
        End Function
    End Class

    ''' <summary>
    ''' A list of elements, as GetElementsByTagName returns it.
    ''' </summary>
    Public Class Collection
        Inherits Stand
        Private ReadOnly items As List(Of Object)

        Public Sub New(ByVal items As List(Of Object))
            MyBase.New(GetType(IElementCollection))
            Me.items = items
        End Sub

        Protected Overrides Function Answer(ByVal name As String, ByVal args() As Object) As Object
            Select Case name
                Case "GetEnumerator" : Return items.GetEnumerator()
                Case "get_Count" : Return items.Count
                Case "get_Item" : Return items(args(0))
            End Select
            Return Nothing
        End Function
    End Class
End Namespace
