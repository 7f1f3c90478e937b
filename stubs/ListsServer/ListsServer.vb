' STAND-IN: this is not SharePoint. It stands in for a SharePoint site's Lists web service
' (_vti_bin/Lists.asmx) so that ListsWSUpdate can be tried and tested on this machine. It listens on
' localhost at the port given on its command line (8080 by default) and answers the five SOAP 1.1
' calls that the client makes, from the lists in lists.xml beside it, held in memory while it runs.

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Module ListsServer

    Const SoapNs As String = "http://schemas.microsoft.com/sharepoint/soap/"
    Const EnvelopeNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Const RowsetNs As String = "#RowsetSchema"

    Dim docData As New XmlDocument()
    Dim docOut As New XmlDocument()

    Sub Main(ByVal args() As String)
        Dim strPort As String = "8080"
        If args.Length > 0 Then strPort = args(0)
        docData.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lists.xml"))

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://localhost:" & strPort & "/")
        listener.Start()
        Console.WriteLine("Lists stand-in server at http://localhost:" & strPort & "/_vti_bin/Lists.asmx")
        Do
            Respond(listener.GetContext())
        Loop
    End Sub

    Private Sub Respond(ByVal ctx As HttpListenerContext)
        Dim strBody As String
        If Not ctx.Request.Url.AbsolutePath.Equals("/_vti_bin/Lists.asmx", StringComparison.OrdinalIgnoreCase) Then
            ctx.Response.StatusCode = 404
            ctx.Response.Close()
            Return
        End If
        Try
            Dim docRequest As New XmlDocument()
            docRequest.Load(ctx.Request.InputStream)
            Dim elCall As XmlElement = CType(docRequest.GetElementsByTagName("Body", EnvelopeNs)(0).FirstChild, XmlElement)
            Dim strMethod As String = elCall.LocalName
            strBody = "<" & strMethod & "Response xmlns='" & SoapNs & "'><" & strMethod & "Result>" & _
                Answer(strMethod, elCall).OuterXml & "</" & strMethod & "Result></" & strMethod & "Response>"
        Catch eApp As Exception
            ctx.Response.StatusCode = 500
            strBody = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & _
                System.Security.SecurityElement.Escape(eApp.Message) & "</faultstring></soap:Fault>"
        End Try
        Dim abytBody() As Byte = Encoding.UTF8.GetBytes("<?xml version='1.0' encoding='utf-8'?>" & _
            "<soap:Envelope xmlns:soap='" & EnvelopeNs & "'><soap:Body>" & strBody & "</soap:Body></soap:Envelope>")
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        ctx.Response.OutputStream.Write(abytBody, 0, abytBody.Length)
        ctx.Response.Close()
    End Sub

    Private Function Answer(ByVal strMethod As String, ByVal elCall As XmlElement) As XmlNode
        Dim elAnswer As XmlElement
        Select Case strMethod
            Case "GetListCollection"
                elAnswer = docOut.CreateElement("Lists")
                For Each elList As XmlElement In docData.DocumentElement.SelectNodes("List")
                    elAnswer.AppendChild(ListNode(elList, False))
                Next
            Case "GetList"
                elAnswer = ListNode(FindList(elCall), True)
            Case "GetListAndView"
                elAnswer = docOut.CreateElement("ListAndView")
                elAnswer.AppendChild(ListNode(FindList(elCall), True))
                ' The list's first View is returned whatever viewName asks for, unlike
                ' SharePoint's GetListAndView, which returns the named view.
                elAnswer.AppendChild(docOut.ImportNode(FindList(elCall)("View"), True))
            Case "GetListItems"
                ' Only listName and rowLimit are read: query, viewFields, viewName and
                ' queryOptions are ignored, and every attribute of each item comes back.
                ' SharePoint, by contrast, filters rows by the CAML query and returns the view's
                ' fields.
                elAnswer = ListItems(FindList(elCall), Argument(elCall, "rowLimit"))
            Case "UpdateListItems"
                elAnswer = UpdateItems(FindList(elCall), elCall("updates", SoapNs))
            Case Else
                Throw New ApplicationException("The Lists service has no method " & strMethod & ".")
        End Select
        Return elAnswer
    End Function

    Private Function Argument(ByVal elCall As XmlElement, ByVal strName As String) As String
        Dim elArg As XmlElement = elCall(strName, SoapNs)
        If elArg Is Nothing Then Return ""
        Return elArg.InnerText
    End Function

    ''' <summary>
    ''' A list is named by its ID, Name or Title, as the real service allows.
    ''' </summary>
    Private Function FindList(ByVal elCall As XmlElement) As XmlElement
        Dim strName As String = Argument(elCall, "listName")
        For Each elList As XmlElement In docData.DocumentElement.SelectNodes("List")
            If String.Equals(elList.GetAttribute("ID"), strName, StringComparison.OrdinalIgnoreCase) Or _
                elList.GetAttribute("Name") = strName Or elList.GetAttribute("Title") = strName Then
                Return elList
            End If
        Next
        Throw New ApplicationException("List does not exist: " & strName)
    End Function

    Private Function ListNode(ByVal elList As XmlElement, ByVal blnFields As Boolean) As XmlElement
        Dim elNode As XmlElement = docOut.CreateElement("List")
        For Each attr As XmlAttribute In elList.Attributes
            elNode.SetAttribute(attr.Name, attr.Value)
        Next
        elNode.SetAttribute("ItemCount", elList("Items").ChildNodes.Count.ToString())
        If blnFields Then elNode.AppendChild(docOut.ImportNode(elList("Fields"), True))
        Return elNode
    End Function

    ''' <summary>
    ''' Rows are set apart by line breaks, as the real service writes them.
    ''' </summary>
    Private Function ListItems(ByVal elList As XmlElement, ByVal strRowLimit As String) As XmlElement
        Dim elAnswer As XmlElement = docOut.CreateElement("listitems")
        Dim elData As XmlElement = docOut.CreateElement("rs", "data", "urn:schemas-microsoft-com:rowset")
        Dim lngLimit As Integer = 100
        If strRowLimit <> "" Then lngLimit = CInt(strRowLimit)

        For Each elItem As XmlElement In elList("Items").ChildNodes
            If elData.ChildNodes.Count \ 2 >= lngLimit Then Exit For
            elData.AppendChild(docOut.CreateWhitespace(vbLf))
            elData.AppendChild(RowNode(elItem))
        Next
        elData.SetAttribute("ItemCount", (elData.ChildNodes.Count \ 2).ToString())
        elData.AppendChild(docOut.CreateWhitespace(vbLf))
        elAnswer.AppendChild(docOut.CreateWhitespace(vbLf))
        elAnswer.AppendChild(elData)
        elAnswer.AppendChild(docOut.CreateWhitespace(vbLf))
        Return elAnswer
    End Function

    Private Function RowNode(ByVal elItem As XmlElement) As XmlElement
        Dim elRow As XmlElement = docOut.CreateElement("z", "row", RowsetNs)
        For Each attr As XmlAttribute In elItem.Attributes
            elRow.SetAttribute("ows_" & attr.Name, attr.Value)
        Next
        Return elRow
    End Function

    ''' <summary>
    ''' Applies each Method of the Batch in turn: Update and Delete find the item by ID, New takes the
    ''' next ID. Each Method gets one Result, with ErrorCode 0x00000000 when it was applied.
    ''' </summary>
    Private Function UpdateItems(ByVal elList As XmlElement, ByVal elUpdates As XmlElement) As XmlElement
        Dim elResults As XmlElement = docOut.CreateElement("Results")
        Dim elItems As XmlElement = elList("Items")

        For Each elMethod As XmlElement In elUpdates.GetElementsByTagName("Method")
            Dim strCmd As String = elMethod.GetAttribute("Cmd")
            Dim strError As String = ""
            Dim elItem As XmlElement = Nothing
            Dim strID As String = ""
            Dim lngNextID As Integer = 1

            For Each elField As XmlElement In elMethod.SelectNodes("Field")
                If elField.GetAttribute("Name") = "ID" Then
                    strID = elField.InnerText
                ElseIf elList("Fields").SelectSingleNode("Field[@Name='" & elField.GetAttribute("Name") & "' and not(@ReadOnly)]") Is Nothing Then
                    strError = "Field " & elField.GetAttribute("Name") & " is not a field of the list that can be set."
                End If
            Next
            For Each elOld As XmlElement In elItems.ChildNodes
                If elOld.GetAttribute("ID") = strID Then elItem = elOld
                lngNextID = Math.Max(lngNextID, CInt(elOld.GetAttribute("ID")) + 1)
            Next

            If strCmd = "New" Then
                elItem = docData.CreateElement("Item")
                elItem.SetAttribute("ID", lngNextID.ToString())
            ElseIf strCmd <> "Update" And strCmd <> "Delete" Then
                strError = "Cmd " & strCmd & " is not Update, New or Delete."
            ElseIf elItem Is Nothing Then
                strError = "Item " & strID & " does not exist. It may have been deleted by another user."
            End If

            Dim elResult As XmlElement = docOut.CreateElement("Result")
            elResult.SetAttribute("ID", elMethod.GetAttribute("ID") & "," & strCmd)
            elResults.AppendChild(elResult)
            If strError <> "" Then
                elResult.AppendChild(docOut.CreateElement("ErrorCode")).InnerText = "0x81020016"
                elResult.AppendChild(docOut.CreateElement("ErrorText")).InnerText = strError
            Else
                If strCmd = "Delete" Then
                    elItems.RemoveChild(elItem)
                Else
                    For Each elField As XmlElement In elMethod.SelectNodes("Field[@Name!='ID']")
                        elItem.SetAttribute(elField.GetAttribute("Name"), elField.InnerText)
                    Next
                    If strCmd = "New" Then elItems.AppendChild(elItem)
                End If
                elResult.AppendChild(docOut.CreateElement("ErrorCode")).InnerText = "0x00000000"
                elResult.AppendChild(RowNode(elItem))
            End If
        Next
        Return elResults
    End Function

End Module
