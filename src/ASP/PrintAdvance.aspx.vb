' Builds the print preview page's control tree and its rendering. FrameworkInitialize points the
' page at a shared string resource, builds the tree, registers the page's file dependencies and
' turns on request validation. The tree is literal markup around a head (a viewport meta tag,
' three stylesheets, an icon and a title) and a form that holds a title span and a print-area div.
' The head renders through a delegate that mixes its children with script text built from request
' and session values. The static fields are filled by the first instance that is constructed and
' are then reused by every later one.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
''' <summary>
''' spTitle, PrintAreaDiv and form1 are assigned below but not declared in this class, so they come
''' from the base class. IRequiresSessionState gives the page the session access that __RenderHead
''' needs for Session("CounterName").
''' </summary>
Public Class ip_printadvance_aspx
    Inherits Global.IP_PrintAdvance
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Guards the one-time load of the two shared fields below. Once it is True, later constructors
    ''' skip the load and reuse those values.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Holds the page's string resource. The offsets passed to WriteUTF8ResourceString and
    ''' CreateResourceBasedLiteralControl index into this resource.
    ''' </summary>
    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/IP/PrintAdvance.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' Dim dependencies(1) declares two slots, index 0 and 1, one for each file path.
            Dim dependencies(1) As String
            dependencies(0) = "~/IP/PrintAdvance.aspx"
            dependencies(1) = "~/IP/PrintAdvance.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Returning False means handlers are not attached by method name, so the base class has to
    ''' wire up any page events itself.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlViewportMeta() As HtmlMeta
        Dim meta As New HtmlMeta()
        meta.Content = "width=device-width, initial-scale=1.0, maximum-scale=1.0, user-scalable=0"
        meta.Name = "viewport"
        Return meta
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlSiteStyleLink() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../CSS/bluestyle.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlReportStyleLink() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../CSS/StyleReport.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlRecordStyleLink() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "../CSS/EMRPatientRecord.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
        DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlIconLink() As HtmlLink
        Dim link As New HtmlLink()
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
        link.Href = "../img/favicon.ico"
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPageTitle() As HtmlTitle
        Dim pageTitle As New HtmlTitle()
        Return pageTitle
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlHead() As HtmlHead
        ' The tag name "head" passed here is the element this control renders.
        Dim head As New HtmlHead("head")
        Dim viewportMeta As HtmlMeta = __BuildControlViewportMeta()
        Dim siteStyleLink, reportStyleLink, recordStyleLink, iconLink As HtmlLink
        Dim pageTitle As HtmlTitle
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(viewportMeta)
        siteStyleLink = __BuildControlSiteStyleLink()
        parser.AddParsedSubObject(siteStyleLink)
        reportStyleLink = __BuildControlReportStyleLink()
        parser.AddParsedSubObject(reportStyleLink)
        recordStyleLink = __BuildControlRecordStyleLink()
        parser.AddParsedSubObject(recordStyleLink)
        iconLink = __BuildControlIconLink()
        parser.AddParsedSubObject(iconLink)
        pageTitle = __BuildControlPageTitle()
        parser.AddParsedSubObject(pageTitle)
        ' The head renders through __RenderHead, which mixes its child controls with raw
        ' script text.
        head.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderHead))
        Return head
    End Function

    Private Sub __RenderHead(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' These indices follow the add order in __BuildControlHead: 0 viewport, 1 to 3
        ' stylesheets, 4 icon, 5 title. Reordering the adds changes what each index renders.
        parameterContainer.Controls(0).RenderControl(__w)
        parameterContainer.Controls(1).RenderControl(__w)
        parameterContainer.Controls(2).RenderControl(__w)
        parameterContainer.Controls(3).RenderControl(__w)
        ' jQuery is written before the title and the ready script that follows it, so that script
        ' can use $.
        __w.Write(vbCrLf & "   <script type=""text/javascript"" src=""../jqueryui/js/jquery-1.9.0.js""></script>" & vbCrLf & "    ")
        parameterContainer.Controls(4).RenderControl(__w)
        parameterContainer.Controls(5).RenderControl(__w)
        ' The click handler is bound on body with a selector, so jQuery also fires it for
        ' #imgbtnclose or #btnDialogClose elements added after the page loads.
        __w.Write(vbCrLf & "    <script type=""text/javascript"">" & vbCrLf & "        $(document).ready(function () {" & vbCrLf & "            //////////////Close dialogbox /////////////////////" & vbCrLf & "            $('body').on('click', '#imgbtnclose,#btnDialogClose', '', function () {" & vbCrLf & "                if (('")
        ' JavaScriptStringEncode escapes quotes and backslashes so the value stays inside the
        ' single-quoted literal. For example, CallFrom=PB gives ('PB') == 'PB', so the window is
        ' redirected to IPAdvance.aspx.
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
        __w.Write("') == 'PB') {" & vbCrLf & "                    window.location.replace(""../IP/IPAdvance.aspx?CallFrom=PB"");" & vbCrLf & "                }" & vbCrLf & "                if ('")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Page")))
        ' Writes 794 bytes from offset 0 of the string resource. The next slice starts at byte
        ' 794, where this one ends.
        Me.WriteUTF8ResourceString(__w, 0, 794, True)
        __w.Write(Session("CounterName"))
        __w.Write("'.toString().length > 0) {" & vbCrLf & "                    var CounterName = '")
        ' Convert.ToString turns a missing session entry into an empty string, so the CounterName
        ' variable gets '' rather than failing.
        __w.Write(Convert.ToString(Session("CounterName")))
        ' Writes 714 bytes from offset 794, ending at 1508, which is where the form's
        ' resource-based literal begins.
        Me.WriteUTF8ResourceString(__w, 794, 714, True)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlspTitle() As HtmlGenericControl
        Dim span As New HtmlGenericControl("span")
        ' Storing the span in the base-class field lets code-behind reach it by name, for example
        ' to replace the "Print Preview" text.
        spTitle = span
        span.ID = "spTitle"
        Dim parser As IParserAccessor = span
        parser.AddParsedSubObject(New LiteralControl("Print Preview"))
        Return span
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPrintAreaDiv() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        PrintAreaDiv = div
        div.ID = "PrintAreaDiv"
        ' display:block shows the div on the first render. In the tree built here, it holds only a
        ' whitespace literal.
        DirectCast(div, IAttributeAccessor).SetAttribute("style", "display:block")
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        Return div
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim form As New HtmlForm()
        form1 = form
        form.ID = "form1"
        Dim titleSpan, printArea As HtmlGenericControl
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div>" & vbCrLf & "        <div class=""TitleDisplay"">"))
        titleSpan = __BuildControlspTitle()
        parser.AddParsedSubObject(titleSpan)
        ' The markup between the title span and the print area comes from the resource: 808 bytes
        ' at offset 1508.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1508, 808, True))
        printArea = __BuildControlPrintAreaDiv()
        parser.AddParsedSubObject(printArea)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "    </div>" & vbCrLf & "    "))
        Return form
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As ip_printadvance_aspx)
        ' Culture is set before any control is created, so it applies to the whole tree.
        InitializeCulture()
        Dim head As HtmlHead
        Dim form As HtmlForm
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        head = __BuildControlHead()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        form = __BuildControlform1()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' This must come before the tree is built, because the resource-based literal in
        ' __BuildControlform1 and the writes in __RenderHead read from this resource.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Adds the .aspx and .vb paths, captured once in the constructor, to this page's file
        ' dependencies.
        AddWrappedFileDependencies(__fileDependencies)
        ' Turns on request validation, so later reads such as Request("CallFrom") and
        ' Request("Page") in __RenderHead are checked.
        Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1449606956
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace

Namespace __ASP
Friend Class FastObjectFactory_app_web_printadvance_aspx_e82a4a1f

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns a new page instance on every call. Nothing is cached between requests.
    ''' </summary>
    Public Shared Function Create_ASP_ip_printadvance_aspx() As Object
        Return New ASP.ip_printadvance_aspx()
    End Function
End Class
End Namespace
