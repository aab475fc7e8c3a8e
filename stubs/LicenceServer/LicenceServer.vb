' Stand-in for the licence server: the SOAP activation services that the dashboard (002's
' wsActivation: Activate, Register1), the activation library (007's wsActivation) and the licence
' manager (011's ActivationService) call. It listens on 127.0.0.1 only and refuses everything:
' every operation answers an empty result (an unlock code that never verifies), the operations
' that answer a Boolean answer False, and those that answer a licence response answer one not
' validated, whose Message names the refused serial number.
'   mono LicenceServer.exe [port]        (port 8731 by default; runs until killed)
Imports System.Net
Imports System.Xml

Module LicenceServer

    ' Operations whose result is a Boolean.
    Private ReadOnly BooleanOperations() As String = {"Register1"}
    ' Operations whose result is a licence response (Validated, Message).
    Private ReadOnly LicenceOperations() As String = {"ActivateProduct"}

    Sub Main(ByVal args() As String)
        Dim port As String = If(args.Length > 0, args(0), "8731")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Licence server stand-in (refuses every activation) listening on http://127.0.0.1:" & port & "/")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Refuse(context)
            Catch ex As Exception
                context.Response.StatusCode = 400
            End Try
            context.Response.Close()
        Loop
    End Sub

    ' Answers the SOAP request with <{Op}Response><{Op}Result>refusal</{Op}Result></{Op}Response>
    ' in the request's own namespace.
    Private Sub Refuse(ByVal context As HttpListenerContext)
        Dim request As New XmlDocument
        request.Load(context.Request.InputStream)
        Dim soapNs As String = request.DocumentElement.NamespaceURI
        Dim operation As XmlElement = request.DocumentElement("Body", soapNs).SelectSingleNode("*")
        Dim answer As String = If(Array.IndexOf(BooleanOperations, operation.LocalName) >= 0, "false", "")

        Dim buffer As New IO.MemoryStream
        Using writer As XmlWriter = XmlWriter.Create(buffer, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
            writer.WriteStartElement("soap", "Envelope", soapNs)
            writer.WriteStartElement("soap", "Body", soapNs)
            writer.WriteStartElement(operation.LocalName & "Response", operation.NamespaceURI)
            If Array.IndexOf(LicenceOperations, operation.LocalName) >= 0 Then
                Dim serial As String = operation.SelectSingleNode("*/*[local-name()='SerialNumber']").InnerText
                writer.WriteStartElement(operation.LocalName & "Result", operation.NamespaceURI)
                writer.WriteElementString("Validated", operation.NamespaceURI, "false")
                writer.WriteElementString("Message", operation.NamespaceURI, "The serial number " & serial & " was refused: this licence server validates no serial numbers.")
            Else
                writer.WriteElementString(operation.LocalName & "Result", operation.NamespaceURI, answer)
            End If
            writer.WriteEndDocument()
        End Using
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.ContentLength64 = buffer.Length
        context.Response.OutputStream.Write(buffer.ToArray(), 0, CInt(buffer.Length))
    End Sub

End Module
