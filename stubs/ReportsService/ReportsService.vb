' Report XML web service stand-in: a SOAP 1.1 endpoint on localhost at the client proxy's Url.
' For each TimeSeriesReport call it creates the program's frmHarness, sets its ServerName,
' UserName and Password from the Authenticate header, and answers with what
' frmHarness.TimeSeriesReport makes of the request document, or with a SOAP fault.
Module ReportsService

    Private Const Soap As String = "http://schemas.xmlsoap.org/soap/envelope/"

    <STAThread()> Sub Main()
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://localhost:8731/")
        listener.Start()
        Console.WriteLine("Report web service stand-in listening on " & listener.Prefixes(0))
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim answer As New IO.MemoryStream()
            Using writer As XmlWriter = XmlWriter.Create(answer)
                writer.WriteStartElement("soap", "Envelope", Soap)
                writer.WriteStartElement("Body", Soap)
                Try
                    Dim request As New XmlDocument()
                    request.Load(context.Request.InputStream)
                    Dim header As XmlElement = Part(request, "Header", "Authenticate")
                    Dim body As XmlElement = Part(request, "Body", "TimeSeriesReport")
                    Dim report As String
                    Using frm As New frmHarness()
                        frm.ServerName = header.Item("ServerName", header.NamespaceURI).InnerText
                        frm.UserName = header.Item("UserName", header.NamespaceURI).InnerText
                        frm.Password = header.Item("Password", header.NamespaceURI).InnerText
                        report = frm.TimeSeriesReport(body.Item("RequestDoc", body.NamespaceURI).InnerText)
                    End Using
                    writer.WriteStartElement("TimeSeriesReportResponse", body.NamespaceURI)
                    writer.WriteElementString("TimeSeriesReportResult", body.NamespaceURI, report)
                    writer.WriteEndElement()
                Catch ex As Exception
                    context.Response.StatusCode = 500
                    writer.WriteStartElement("Fault", Soap)
                    writer.WriteElementString("faultcode", "", "soap:Server")
                    writer.WriteElementString("faultstring", "", ex.Message)
                    writer.WriteEndElement()
                End Try
                writer.WriteEndElement()
                writer.WriteEndElement()
            End Using
            context.Response.ContentType = "text/xml; charset=utf-8"
            context.Response.OutputStream.Write(answer.ToArray(), 0, CInt(answer.Length))
            context.Response.Close()
        Loop
    End Sub

    ' The element of the envelope's Header or Body with the given local name.
    Private Function Part(ByVal request As XmlDocument, ByVal section As String, ByVal name As String) As XmlElement
        For Each node As XmlNode In request.DocumentElement.Item(section, Soap).ChildNodes
            If node.LocalName = name Then Return CType(node, XmlElement)
        Next
        Throw New XmlException("The SOAP " & section & " has no " & name & " element.")
    End Function

End Module
