' A stand-in for the cosuserwebdesktop web service, not the service itself: it answers the proxy's
' SOAP 1.1 calls over HTTP on this machine. validatelogin returns the rows of users.xml whose UserId
' and Password match; ValidateSystem, the licence check, always refuses with a table of no rows.
Public Module StandIn
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const ServiceNs As String = "http://tempuri.org/"

    ' Starts answering at the prefix, such as http://localhost:8731/, and returns at once.
    Public Sub Start(prefix As String)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, listener)
    End Sub

    Private Sub Answer(pending As IAsyncResult)
        Dim listener As HttpListener = CType(pending.AsyncState, HttpListener)
        Dim context As HttpListenerContext = listener.EndGetContext(pending)
        listener.BeginGetContext(AddressOf Answer, listener)

        Dim request As New XmlDocument()
        request.Load(context.Request.InputStream)
        Dim message As XmlElement = CType(request.GetElementsByTagName("Body", SoapNs)(0).FirstChild, XmlElement)
        Dim operation As String = message.LocalName
        Dim result As DataTable
        If operation = "validatelogin" Then
            result = MatchingUsers(message("UserId", ServiceNs).InnerText, message("Password", ServiceNs).InnerText)
        Else
            result = New DataTable("ValidateSystem")
        End If

        context.Response.ContentType = "text/xml; charset=utf-8"
        Dim serializer As New XmlSerializer(GetType(DataTable), New XmlRootAttribute(operation & "Result") With {.Namespace = ServiceNs})
        Using writer As XmlWriter = XmlWriter.Create(context.Response.OutputStream)
            writer.WriteStartElement("soap", "Envelope", SoapNs)
            writer.WriteStartElement("Body", SoapNs)
            writer.WriteStartElement(operation & "Response", ServiceNs)
            serializer.Serialize(writer, result)
            writer.WriteEndDocument()
        End Using
        context.Response.Close()
    End Sub

    Private Function MatchingUsers(userId As String, password As String) As DataTable
        Dim users As New DataSet()
        users.ReadXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "users.xml"))
        Dim table As DataTable = users.Tables("user")
        Dim matches As DataTable = table.Clone()
        For Each row As DataRow In table.Rows
            If row("UserId").Equals(userId) AndAlso row("Password").Equals(password) Then matches.ImportRow(row)
        Next
        Return matches
    End Function

    Sub Main(args() As String)
        Start(args(0))
        Console.WriteLine("cosuserwebdesktop stand-in listening on " & args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
