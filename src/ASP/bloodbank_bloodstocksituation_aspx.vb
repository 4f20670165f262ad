Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    ''' <summary>
    ''' Page class built from the markup. It inherits the code-behind, so the designer fields are
    ''' set here.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class bloodbank_bloodstocksituation_aspx
        Inherits Global.BloodBank_BloodStockSituation

        ''' <summary>
        ''' Shared, so these are filled once on the first construction and reused by later
        ''' instances.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds this page's markup text, read once in the constructor. FrameworkInitialize passes
        ''' it to SetStringResourcePointer so that CreateResourceBasedLiteralControl can cut spans
        ''' out of it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Holds the wrapped dependency list built from the two paths in the constructor.
        ''' FrameworkInitialize adds it to the page on each construction through
        ''' AddWrappedFileDependencies.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every instance, not only the first, because it is an instance property of the
            ' page rather than part of the shared state.
            Me.AppRelativeVirtualPath = "~/BloodBank/BloodStockSituation.aspx"
            ' The flag is set only after both shared fields are filled, so a later instance that
            ' sees True finds them ready and skips reading the resource again.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' VB array bound 1 gives two elements.
                Dim dependencies As String() = New String(1) {}
                ' Both entries are app-relative paths in the same form as AppRelativeVirtualPath:
                ' the markup file and then its code-behind.
                dependencies(0) = "~/BloodBank/BloodStockSituation.aspx"
                dependencies(1) = "~/BloodBank/BloodStockSituation.aspx.vb"
                ' A change to either file invalidates this compiled page.
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                ' From here on, each construction reuses the shared values and runs only the lines
                ' after End If.
                __initialized = True
            End If
            ' ScriptTimeout is in seconds; 30,000,000 s is about 347 days. It is set on every
            ' construction and applies only when debug compilation is off.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' With this override returning False, the base page does not search for event handler
        ''' methods by name.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' Automatic event wiring is off, so Page_Load runs only through its Handles
                ' Me.Load clause.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Each __BuildControl function creates one head child and returns it without adding it
        ''' anywhere. __BuildControl__control2 calls them and appends each result, so the order of
        ''' calls there fixes the order of tags in the output.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlMeta
            Dim meta As New HtmlMeta()
            ' Set as a raw attribute because HtmlMeta has no charset property.
            CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
            ' Returned unattached; only the caller decides where it sits in the head.
            Return meta
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            ' The title text is added as a literal child, so it renders between the title tags
            ' exactly as given here.
            parser.AddParsedSubObject(New LiteralControl("Ellíder Blood Bank- Blood Bank Management System"))
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlMeta
            Dim meta As New HtmlMeta()
            ' Name and Content are typed properties and render as the name and content attributes
            ' of the meta tag.
            meta.Name = "viewport"
            meta.Content = "width=device-width, initial-scale=1.0"
            Return meta
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlMeta
            Dim meta As New HtmlMeta()
            meta.Name = "description"
            meta.Content = "Ellíder CAS - Centralised Appointment System"
            Return meta
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As HtmlMeta
            Dim meta As New HtmlMeta()
            meta.Name = "author"
            meta.Content = "Cylaza Info Solutions Pvt. Ltd."
            Return meta
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As HtmlLink
            Dim link As New HtmlLink()
            ' Href goes through the typed property, but HtmlLink has no property for rel, so rel
            ' is set as a raw attribute.
            link.Href = "../CSS/bluestyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/StyleReport.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/bluestyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/StyleReport.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/EMRStyle.css"
            ' The capital S in the rel value is kept as written; HTML matches link types without
            ' regard to case.
            CType(link, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRPatientRecord.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As HtmlLink
            Dim link As New HtmlLink()
            CType(link, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
            ' The path has no "../", so it resolves under the page's own folder, BloodBank/img.
            link.Href = "img/favicon.ico"
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As HtmlLink
            Dim link As New HtmlLink()
            ' As with the other stylesheet links, this href is relative to the page's folder, so
            ' "../" steps up one level to reach the jqueryui folder.
            link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlHead
            ' The string passed to the constructor is the tag name, so the element renders as a
            ' head tag.
            Dim head As New HtmlHead("head")
            Dim charsetMeta As HtmlMeta = __BuildControl__control3()
            Dim emrStyleLink, patientRecordLink, iconLink, jqueryUiLink As HtmlLink
            Dim title As HtmlTitle
            Dim viewportMeta, descriptionMeta, authorMeta As HtmlMeta
            Dim blueStyleLink, reportStyleLink, blueStyleTypedLink, reportStyleTypedLink As HtmlLink
            ' Children are appended in this order: charset meta, title, the commented-out viewport
            ' meta, the description and author metas, six stylesheet links, the icon link, the
            ' jQuery UI link, and then the first resource span.
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(charsetMeta)
            title = __BuildControl__control4()
            parser.AddParsedSubObject(title)
            ' This literal and the one after it enclose the viewport meta in an HTML comment, so
            ' browsers ignore it.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <!-- "))
            viewportMeta = __BuildControl__control5()
            parser.AddParsedSubObject(viewportMeta)
            parser.AddParsedSubObject(New LiteralControl("-->" & vbCrLf & "    "))
            descriptionMeta = __BuildControl__control6()
            parser.AddParsedSubObject(descriptionMeta)
            authorMeta = __BuildControl__control7()
            parser.AddParsedSubObject(authorMeta)
            blueStyleLink = __BuildControl__control8()
            parser.AddParsedSubObject(blueStyleLink)
            reportStyleLink = __BuildControl__control9()
            parser.AddParsedSubObject(reportStyleLink)
            blueStyleTypedLink = __BuildControl__control10()
            parser.AddParsedSubObject(blueStyleTypedLink)
            reportStyleTypedLink = __BuildControl__control11()
            parser.AddParsedSubObject(reportStyleTypedLink)
            emrStyleLink = __BuildControl__control12()
            parser.AddParsedSubObject(emrStyleLink)
            patientRecordLink = __BuildControl__control13()
            parser.AddParsedSubObject(patientRecordLink)
            ' This is plain markup text. The two HTML comments reach the browser, but no control
            ' is created for them.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <!-- Fav and touch icons --> " & vbCrLf & "    <!-- Fav and touch icons -->" & vbCrLf & "    "))
            iconLink = __BuildControl__control14()
            parser.AddParsedSubObject(iconLink)
            jqueryUiLink = __BuildControl__control15()
            parser.AddParsedSubObject(jqueryUiLink)
            ' Resource text runs from offset 0 for 1615 characters. The form continues at 1615, so
            ' the two spans must stay contiguous, ending at 2193.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1615, True))
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlPrintAreaDiv() As HtmlGenericControl
            ' The tag name given here is what renders. Changing it changes the element but leaves
            ' the ID and the designer field binding as they are.
            Dim div As New HtmlGenericControl("div")
            ' Binds the designer field to this instance. LoadDetails writes its InnerHtml, which
            ' replaces this whitespace child.
            PrintAreaDiv = div
            div.ID = "PrintAreaDiv"
            ' The inline style is stored as a raw attribute string rather than through the Style
            ' collection.
            CType(div, IAttributeAccessor).SetAttribute("style", "display: block")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return div
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            ' As with PrintAreaDiv, the new form is stored in the designer field before its ID is
            ' set, so code-behind can reach it through form1.
            form1 = form
            form.ID = "form1"
            Dim printDiv As HtmlGenericControl
            Dim parser As IParserAccessor = form
            ' Resource span 1615 to 2193 is rendered before the print area div.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1615, 578, True))
            printDiv = __BuildControlPrintAreaDiv()
            parser.AddParsedSubObject(printDiv)
            ' This closing tag is literal text, so its opening tag must come from earlier literal
            ' text rather than from a control. Editing one without the other breaks the nesting.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As bloodbank_bloodstocksituation_aspx)
            ' Culture is set before any control is parsed.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            ' The page itself is the root parser accessor. The literals, the head and the form
            ' become its top-level children in the order they are added.
            Dim parser As IParserAccessor = __ctrl
            ' The doctype and opening html tag are literal text. This makes the head the first
            ' child of the page that is not a literal.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            ' These closing tags match the openers added as literals in the lines above, when the
            ' tree is first started and then before the form.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs before the resource pointer is set and before the tree is
            ' built.
            MyBase.FrameworkInitialize()
            ' Must precede the tree build, because CreateResourceBasedLiteralControl reads from
            ' this pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Called on each construction, using the list built once in the constructor.
            AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation for the form, query string and cookie values of this
            ' page.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a constant, so the value is the same for every instance and every request.
            Return -1690655814
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Hands the request to the base page, which runs the page life cycle;
            ' FrameworkInitialize runs there before the Load event.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
