Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' This page class builds the control tree of generalerror.aspx on top of the code-behind
    ''' class.
    ''' </summary>
    Public Class error_generalerror_aspx
        Inherits Global.error_generalerror

        ''' <summary>
        ''' These shared fields are filled once by the first instance, and later instances reuse
        ''' them.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's static markup text, read once in the constructor and handed to
        ''' SetStringResourcePointer in FrameworkInitialize so the resource-based literals can slice
        ''' from it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' The wrapped dependency list covers both the markup file and its code-behind file, and
        ''' FrameworkInitialize attaches it to every instance.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' The virtual path is set on every instance. Only the reads of shared state are
            ' guarded, so later instances skip the resource read and the dependency lookup.
            Me.AppRelativeVirtualPath = "~/error/generalerror.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' The two paths given here become the dependency list that
                ' AddWrappedFileDependencies registers for each request.
                __fileDependencies = Me.GetWrappedFileDependencies({"~/error/generalerror.aspx", "~/error/generalerror.aspx.vb"})
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' False turns off name-based event wiring. Page_Load is bound through Handles Me.Load, so
        ''' it runs once per load rather than twice.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' HtmlLink has a typed property only for Href, so rel and type go through
        ''' IAttributeAccessor and are rendered as plain attributes.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/stylesheet-8000.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        ''' <summary>
        ''' The title text is a single literal child, so the rendered title is exactly that string.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Passwordstate"))
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllitHead() As Literal
            Dim literal As New Literal()
            ' The field is assigned here so Page_Load can set litHead.Text.
            litHead = literal
            literal.ID = "litHead"
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlHead
            ' The constructor argument is the tag name, not the control ID.
            Dim head As New HtmlHead("head")
            Dim link As HtmlLink = __BuildControl__control3()
            Dim title As HtmlTitle
            Dim literal As Literal
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(link)
            ' Children render in the order they are added: stylesheet, jQuery, title, then
            ' litHead's styling.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>" & vbCrLf & "    "))
            title = __BuildControl__control4()
            parser.AddParsedSubObject(title)
            literal = __BuildControllitHead()
            parser.AddParsedSubObject(literal)
            ' This literal is the first slice of the shared string resource, starting at offset 0
            ' with length 1019. The later slices begin where this one ends.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1019, True))
            Return head
        End Function

        ''' <summary>
        ''' The manager is the first control added to form1, so it exists before MainPanel, the AJAX
        ''' panel that relies on it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
            Dim manager As New Telerik.Web.UI.RadScriptManager()
            ' Assigning the field gives the code-behind a typed reference to the control. The same
            ' pattern is repeated for every control that has an ID.
            RadScriptManager1 = manager
            manager.ID = "RadScriptManager1"
            ' The timeout is in seconds, so 3600 allows asynchronous postbacks to run for up to
            ' one hour.
            manager.AsyncPostBackTimeout = 3600
            Return manager
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlImage2() As Image
            Dim img As New Image()
            Image2 = img
            ' The theme skin is applied before the explicit properties, so the values set below
            ' override it.
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image2"
            img.ImageUrl = "~/images/black-error-16.png"
            img.ImageAlign = ImageAlign.Baseline
            Return img
        End Function

        ''' <summary>
        ''' The code block holds the resource slice at offset 1019 with length 1206. That is 0 +
        ''' 1019, so it continues directly after the head slice and ends at 2225.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRadCodeBlock1() As Telerik.Web.UI.RadCodeBlock
            Dim codeBlock As New Telerik.Web.UI.RadCodeBlock()
            RadCodeBlock1 = codeBlock
            codeBlock.ID = "RadCodeBlock1"
            Dim parser As IParserAccessor = codeBlock
            ' The final True marks the slice as ASCII-only text for the resource reader.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1019, 1206, True))
            Return codeBlock
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlNormalErrorMessage() As HtmlGenericControl
            ' This is a server-side div, so the code-behind can reach it through the
            ' NormalErrorMessage field. Its only non-whitespace child is the code block.
            Dim div As New HtmlGenericControl("div")
            NormalErrorMessage = div
            div.ID = "NormalErrorMessage"
            Dim codeBlock As Telerik.Web.UI.RadCodeBlock
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            codeBlock = __BuildControlRadCodeBlock1()
            parser.AddParsedSubObject(codeBlock)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return div
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMainPanel() As Telerik.Web.UI.RadAjaxPanel
            ' MainPanel lays out the error body in order: opening container markup, the error
            ' icon, the resource slice at 2225, the NormalErrorMessage div, then closing markup.
            Dim panel As New Telerik.Web.UI.RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            Dim img As Image
            Dim div As HtmlGenericControl
            Dim parser As IParserAccessor
            ' Unit(100.0, Percentage) renders as 100%, so the panel fills its container in both
            ' directions.
            panel.Width = New Unit(100.0R, UnitType.Percentage)
            panel.Height = New Unit(100.0R, UnitType.Percentage)
            panel.CssClass = "mainPanel"
            parser = panel
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf & "        <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "         <div class=""title"">"))
            img = __BuildControlImage2()
            parser.AddParsedSubObject(img)
            ' The offset 2225 equals 1019 + 1206, so this slice follows the code block's slice.
            ' Its length is 264.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2225, 264, True))
            div = __BuildControlNormalErrorMessage()
            parser.AddParsedSubObject(div)
            parser.AddParsedSubObject(New LiteralControl("                    " & vbCrLf & "        </div>" & vbCrLf & "        </div>" & vbCrLf & "    "))
            Return panel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlCloseButton() As LinkButton
            ' The button sits inside the hidden popupFooter div, so it shows only if client script
            ' reveals that footer.
            Dim button As New LinkButton()
            CloseButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "CloseButton"
            button.CssClass = "stLink2"
            button.Text = "Close"
            ' The footer around this button starts hidden by inline display: none.
            button.OnClientClick = "Close_Window()"
            ' The inline style is set as a raw attribute and is written out unchanged next to the
            ' stStyle CssClass.
            CType(button, IAttributeAccessor).SetAttribute("style", "margin-right: 25px;")
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            ' The form contains, in order, the script manager, the outerPageContainer wrapping
            ' MainPanel, and the hidden footer with CloseButton.
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim manager As Telerik.Web.UI.RadScriptManager
            Dim panel As Telerik.Web.UI.RadAjaxPanel
            Dim button As LinkButton
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            manager = __BuildControlRadScriptManager1()
            parser.AddParsedSubObject(manager)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "    "))
            panel = __BuildControlMainPanel()
            parser.AddParsedSubObject(panel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "        <div class=""popupFooter"" id=""popupFooter"" style=""display: none;"">" & vbCrLf & "            "))
            button = __BuildControlCloseButton()
            parser.AddParsedSubObject(button)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf))
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As error_generalerror_aspx)
            ' ViewState for this page is always encrypted.
            __ctrl.ViewStateEncryptionMode = System.Web.UI.ViewStateEncryptionMode.Always
            ' Culture is set before any control is built, so controls are created under it.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            ' The surrounding html and body tags are plain literals, so only the head and the form
            ' are server controls at the top level.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base call runs first so the page is set up before its controls are added.
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before the tree is built, because the
            ' resource-based literals read from it.
            Me.SetStringResourcePointer(__stringResource, 0)
            ' The tree must be built here rather than in the constructor, because building it
            ' relies on the resource pointer set just above.
            __BuildControlTree(Me)
            ' Registers the shared dependency list that was resolved once in the constructor.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Request validation applies when the form, query string and cookies are first read.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' The page framework uses this constant to tie view state to this page type, so it
            ' must stay the same across requests.
            Return -1879213743
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' The override only delegates to the base page. The whole request lifecycle runs
            ' there, including the FrameworkInitialize override above.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
