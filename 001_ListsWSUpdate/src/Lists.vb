' Sends the SharePoint Lists calls as SOAP 1.1 requests and returns each reply as an XmlNode.
' Every public method hands its own name and arguments to CallMethod, whose Invoke finds that
' method by name, reads its SoapDocumentMethod attribute and writes the arguments as elements
' named after the parameters. Url must point at the real server before the first call, since the
' constructor only sets a localhost default.
Imports System.Net
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Services.Description
Imports System.Xml

Namespace SharePoint

    ''' <summary>
    ''' SOAP 1.1 client of a SharePoint site's Lists web service. The form replaces "localhost" in
    ''' Url with the server it prompts for.
    ''' </summary>
    <WebServiceBinding(Name:="ListsSoap", [Namespace]:=Lists.SoapNamespace)> _
    Public Class Lists
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Used both as the XML namespace of requests and replies and as the prefix of each
        ''' SOAPAction, which is this value followed by the method name.
        ''' </summary>
        Public Const SoapNamespace As String = "http://schemas.microsoft.com/sharepoint/soap/"

        Public Sub New()
            MyBase.New()
            Me.Url = "http://localhost/_vti_bin/Lists.asmx"
        End Sub

        ''' <summary>
        ''' Wrapped literal style sends one element named after the method, with one child per
        ''' parameter named as the parameter, so renaming a parameter renames the element the server
        ''' reads (listName, rowLimit, updates).
        ''' </summary>
        <SoapDocumentMethod(SoapNamespace & "GetListCollection", RequestNamespace:=SoapNamespace, _
            ResponseNamespace:=SoapNamespace, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetListCollection() As XmlNode
            ' The string must equal this method's own name, because Invoke looks the method up by
            ' it.
            Return CallMethod("GetListCollection")
        End Function

        <SoapDocumentMethod(SoapNamespace & "GetList", RequestNamespace:=SoapNamespace, _
            ResponseNamespace:=SoapNamespace, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetList(ByVal listName As String) As XmlNode
            Return CallMethod("GetList", listName)
        End Function

        <SoapDocumentMethod(SoapNamespace & "GetListAndView", RequestNamespace:=SoapNamespace, _
            ResponseNamespace:=SoapNamespace, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetListAndView(ByVal listName As String, ByVal viewName As String) As XmlNode
            Return CallMethod("GetListAndView", listName, viewName)
        End Function

        <SoapDocumentMethod(SoapNamespace & "GetListItems", RequestNamespace:=SoapNamespace, _
            ResponseNamespace:=SoapNamespace, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function GetListItems(ByVal listName As String, ByVal viewName As String, ByVal query As XmlNode, _
            ByVal viewFields As XmlNode, ByVal rowLimit As String, ByVal queryOptions As XmlNode) As XmlNode
            Return CallMethod("GetListItems", listName, viewName, query, viewFields, rowLimit, queryOptions)
        End Function

        <SoapDocumentMethod(SoapNamespace & "UpdateListItems", RequestNamespace:=SoapNamespace, _
            ResponseNamespace:=SoapNamespace, Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function UpdateListItems(ByVal listName As String, ByVal updates As XmlNode) As XmlNode
            Return CallMethod("UpdateListItems", listName, updates)
        End Function

        ''' <summary>
        ''' Mono leaves the HTTP status out of the message of a failed request; the form looks for
        ''' "404" in it, so the message is written again as the .NET Framework words it.
        ''' </summary>
        Private Function CallMethod(ByVal strMethod As String, ByVal ParamArray aobjArgs() As Object) As XmlNode
            Try
                ' Invoke returns the return value followed by any out parameters; element 0 is the
                ' content of the reply's Result element.
                Return CType(Me.Invoke(strMethod, aobjArgs)(0), XmlNode)
            Catch eWeb As WebException When TypeOf eWeb.Response Is HttpWebResponse
                ' Only failures that came with an HTTP response reach here; a refused connection
                ' has no response and passes through unchanged.
                Dim resp As HttpWebResponse = CType(eWeb.Response, HttpWebResponse)
                ' CInt gives the status number, so a NotFound reply reads "HTTP status 404: "
                ' followed by the server's description; the original exception is kept as
                ' InnerException, with its Status and Response.
                Throw New WebException("The request failed with HTTP status " & CInt(resp.StatusCode) & ": " & _
                    resp.StatusDescription & ".", eWeb, eWeb.Status, eWeb.Response)
            End Try
        End Function

    End Class

End Namespace
