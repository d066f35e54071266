''' <summary>
''' Stand-in for an HTML engine, not one. Mono's WebBrowser control creates Mono.WebKit.WebBrowser
''' from the assembly mono-webkit when MONO_BROWSER_ENGINE=webkit is set, and uses it as
''' Mono.WebBrowser.IWebBrowser. Visual Basic cannot declare that interface's CreateNewWindow event
''' (its delegate returns a value), so each new WebBrowser is a proxy that answers the interface.
''' It keeps the HTML set through DocumentText and shows it in the control as plain text, tags
''' dropped and &lt;br&gt; as line breaks; the members that the control does not need stay empty.
''' </summary>
<Engine>
Public Class WebBrowser
    Inherits ContextBoundObject
End Class

<AttributeUsage(AttributeTargets.Class)>
Public Class EngineAttribute
    Inherits ProxyAttribute

    Public Overrides Function CreateInstance(ByVal serverType As Type) As MarshalByRefObject
        Return New Engine(serverType, Nothing).GetTransparentProxy()
    End Function

End Class

''' <summary>
''' Answers IWebBrowser, and the IDocument and IElement that DocumentText goes through.
''' </summary>
Public Class Engine
    Inherits RealProxy
    Implements IRemotingTypeInfo

    ' The browser's proxy; the document and element proxies keep their text there.
    Private ABrowser As Engine
    Private AHTML As String = ""
    Private AView As TextBox

    Public Sub New(ByVal AType As Type, ByVal ABrowser As Engine)
        MyBase.New(AType)
        Me.ABrowser = If(ABrowser, Me)
    End Sub

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

    Public Function CanCastTo(ByVal AType As Type, ByVal AObject As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return AType Is GetType(IWebBrowser)
    End Function

    Public Overrides Function Invoke(ByVal AMessage As IMessage) As IMessage
        Dim ACall As IMethodCallMessage
        Dim AReturn As Type
        Dim AResult As Object = Nothing
        Dim AText As String

        If TypeOf AMessage Is IConstructionCallMessage Then
            Return EnterpriseServicesHelper.CreateConstructionReturnMessage(AMessage, GetTransparentProxy())
        End If

        ACall = AMessage
        AReturn = CType(ACall.MethodBase, MethodInfo).ReturnType

        Select Case ACall.MethodName
            Case "Load"
                ' The control hands in its own handle; the text is shown in a box that fills it.
                AView = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
                Control.FromHandle(ACall.GetArg(0)).Controls.Add(AView)
                AResult = True
            Case "get_Document", "get_DocumentElement", "get_Navigation"
                AResult = New Engine(AReturn, ABrowser).GetTransparentProxy()
            Case "get_OuterHTML"
                AResult = ABrowser.AHTML
            Case "set_OuterHTML"
                ABrowser.AHTML = ACall.GetArg(0)
                AText = Regex.Replace(ABrowser.AHTML, "[\r\n]", "")
                AText = Regex.Replace(AText, "<br\s*/?>", vbCrLf, RegexOptions.IgnoreCase)
                ABrowser.AView.Text = Regex.Replace(AText, "<[^>]*>", "")
            Case Else
                If AReturn.IsValueType And AReturn IsNot GetType(Void) Then AResult = Activator.CreateInstance(AReturn)
        End Select

        Return New ReturnMessage(AResult, Nothing, 0, ACall.LogicalCallContext, ACall)
    End Function

End Class
