' Stand-in for the licence web service (LicenseService.asmx) that the gateway calls.
' It ALWAYS REFUSES: every device comes back with Respon "Refused", deletes answer "Refused",
' and the version and next-number calls answer a SOAP fault "Refused".
' This is NOT the real licence service; it only speaks the same SOAP 1.1 shapes so the
' gateway's WCF client (basicHttpBinding, data contract format) can read the answers.
'
' Usage: mono LicenseServer.exe PORT   (listens on http://127.0.0.1:PORT/, any path)

Module Program

    ReadOnly SoapNs As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    ReadOnly Tns As XNamespace = "http://tempuri.org/"
    ReadOnly XsiNs As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"

    ' License_Cls members in the order the data contract serializer reads them.
    ' Required members get a default if the request left them out.
    ReadOnly LicenseFields As String() = {"DeviceID", "Platform", "Model", "DeviceVersion", "SoftwareVersion",
        "ExpiringDate", "LastRenew", "Encrypt", "Digit", "Respon", "IsDeleted"}
    ReadOnly RequiredDefaults As New Dictionary(Of String, String) From {
        {"ExpiringDate", "0001-01-01T00:00:00"}, {"LastRenew", "0001-01-01T00:00:00"}, {"IsDeleted", "false"}}

    ReadOnly Operations As String() = {"RefreshCompanyLicense", "DeleteInServer", "GetLatestGatewayVersion", "GetNextNumber"}

    Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length < 1 OrElse Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("usage: LicenseServer.exe PORT")
            Return 2
        End If
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Handle(ctx)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
                Try
                    ctx.Response.Abort()
                Catch
                End Try
            End Try
        Loop
    End Function

    Sub Handle(ctx As HttpListenerContext)
        Dim req = ctx.Request
        ' Each answer ends its connection, so the client never reuses one that the listener may drop when idle.
        ctx.Response.KeepAlive = False
        If req.HttpMethod <> "POST" Then
            Console.WriteLine(req.HttpMethod & " " & req.Url.AbsolutePath & " -> 405")
            ctx.Response.StatusCode = 405
            ctx.Response.Close()
            Return
        End If

        Dim text As String
        Using reader As New StreamReader(req.InputStream, Encoding.UTF8)
            text = reader.ReadToEnd()
        End Using

        Dim bodyElem As XElement = Nothing
        Try
            Dim doc = XDocument.Parse(text)
            Dim body = doc.Root.Element(SoapNs + "Body")
            If body IsNot Nothing Then bodyElem = body.Elements().FirstOrDefault()
        Catch
        End Try

        ' Operation: from the SOAPAction header ("http://tempuri.org/Name"), else the body's first element.
        Dim op As String = If(req.Headers("SOAPAction"), "").Trim().Trim(""""c)
        op = op.Substring(op.LastIndexOf("/"c) + 1)
        If Not Operations.Contains(op) AndAlso bodyElem IsNot Nothing Then op = bodyElem.Name.LocalName

        Dim status As Integer = 200
        Dim result As XElement
        Select Case If(bodyElem Is Nothing, "", op)
            Case "RefreshCompanyLicense"
                result = RefreshCompanyLicense(bodyElem)
            Case "DeleteInServer"
                result = New XElement(Tns + "DeleteInServerResponse",
                                      New XElement(Tns + "DeleteInServerResult", "Refused"))
            Case "GetLatestGatewayVersion", "GetNextNumber"
                status = 500
                result = Fault("soap:Server", "Refused")
            Case Else
                status = 500
                result = Fault("soap:Client", "Unknown operation or malformed SOAP request")
        End Select

        Dim envelope As New XElement(SoapNs + "Envelope",
            New XAttribute(XNamespace.Xmlns + "soap", SoapNs.NamespaceName),
            New XAttribute(XNamespace.Xmlns + "xsi", XsiNs.NamespaceName),
            New XElement(SoapNs + "Body", result))
        Dim bytes = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" &
                                          envelope.ToString(SaveOptions.DisableFormatting))

        Console.WriteLine("POST " & req.Url.AbsolutePath & " " & If(op = "", "?", op) & " -> " & status &
                          If(status = 200, "", " fault"))
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    ' Echo each License_Cls sent in AllObj_License, with Respon set to "Refused".
    Function RefreshCompanyLicense(request As XElement) As XElement
        Dim response As New XElement(Tns + "RefreshCompanyLicenseResponse")
        Dim list = request.Elements().FirstOrDefault(Function(e) e.Name.LocalName = "AllObj_License")
        If list Is Nothing Then Return response ' nothing sent: no result element (client gets Nothing)

        Dim result As New XElement(Tns + "RefreshCompanyLicenseResult")
        For Each item In list.Elements()
            Dim copy As New XElement(Tns + "License_Cls")
            If CStr(item.Attribute(XsiNs + "nil")) = "true" Then
                copy.Add(New XAttribute(XsiNs + "nil", "true"))
            Else
                For Each name In LicenseFields
                    Dim field = item.Elements().FirstOrDefault(Function(e) e.Name.LocalName = name)
                    If name = "Respon" Then
                        copy.Add(New XElement(Tns + "Respon", "Refused"))
                    ElseIf field IsNot Nothing Then
                        Dim f As New XElement(Tns + name, field.Value)
                        If CStr(field.Attribute(XsiNs + "nil")) = "true" Then f.Add(New XAttribute(XsiNs + "nil", "true"))
                        copy.Add(f)
                    ElseIf RequiredDefaults.ContainsKey(name) Then
                        copy.Add(New XElement(Tns + name, RequiredDefaults(name)))
                    End If
                Next
            End If
            result.Add(copy)
        Next
        response.Add(result)
        Return response
    End Function

    ' SOAP 1.1 fault; faultcode/faultstring are unqualified per the SOAP 1.1 schema.
    Function Fault(code As String, message As String) As XElement
        Return New XElement(SoapNs + "Fault",
                            New XElement("faultcode", code),
                            New XElement("faultstring", message))
    End Function

End Module
