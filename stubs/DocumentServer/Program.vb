' Stands in for the document server (the DORVODOR/LANLAREL server that the client reaches over .NET Remoting).
' Usage: DocumentServer.exe <port> <data folder>   (under Mono: MONO_IOMAP=all mono DocumentServer.exe ..., since
' PelnoRa's DORVODOR_Manifest reads the uploaded Manifest.xml through a "\" path)
' Listens on 127.0.0.1:<port>, serves PelnoRa.IDFS and PelnoRa.ISSA at DORVODOR/DORVODORRemoteCalls.rem and
' PelnoRa.IFileDownload and PelnoRa.IFileUpload at DORVODOR/DORVODORRemoteFileTransfer.rem, and answers the
' plain GETs of DORVODOR/test.asp (the caller's address) and ...rem?wsdl.
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Messaging

Module Program

	Function Main(ByVal aArgs() As String) As Integer
		If aArgs.Length < 2 Then
			Console.Error.WriteLine("Usage: DocumentServer.exe <port> <data folder>")
			Return 1
		End If
		Dim sSeed As String = Path.Combine(Path.GetDirectoryName(GetType(Program).Assembly.Location), "DocumentServerSeed.xml")
		Store.Open(aArgs(1), sSeed)

		Dim oChannelProperties As New Hashtable
		oChannelProperties("name") = "DocumentServer"
		oChannelProperties("port") = CInt(aArgs(0))
		oChannelProperties("bindTo") = PlainGetSink.BindAddress
		oChannelProperties("machineName") = PlainGetSink.BindAddress
		Dim oFormatterProperties As New Hashtable
		oFormatterProperties("typeFilterLevel") = "Full"
		Dim oGets As New PlainGetSinkProvider
		Dim oBinary As New BinaryServerFormatterSinkProvider(oFormatterProperties, Nothing)
		oGets.Next = oBinary
		oBinary.Next = New SoapServerFormatterSinkProvider(oFormatterProperties, Nothing)
		ChannelServices.RegisterChannel(New HttpServerChannel(oChannelProperties, oGets), False)

		RemotingServices.Marshal(New RemoteCalls, "DORVODOR/DORVODORRemoteCalls.rem")
		RemotingServices.Marshal(New FileTransfer, "DORVODOR/DORVODORRemoteFileTransfer.rem")

		Console.WriteLine("Document server listening on http://" & PlainGetSink.BindAddress & ":" & aArgs(0) & " with data in " & Store.DataPath)
		Threading.Thread.Sleep(Threading.Timeout.Infinite)
		Return 0
	End Function

End Module

''' <summary>Answers the client's plain GETs before the formatters see them: test.asp gives the caller's
''' address (the client logs it), a ?wsdl request says which object the URL names.</summary>
Friend Class PlainGetSinkProvider
	Implements IServerChannelSinkProvider

	Private oNextProvider As IServerChannelSinkProvider

	Public Property [Next]() As IServerChannelSinkProvider Implements IServerChannelSinkProvider.Next
		Get
			Return oNextProvider
		End Get
		Set(ByVal value As IServerChannelSinkProvider)
			oNextProvider = value
		End Set
	End Property

	Public Function CreateSink(ByVal channel As IChannelReceiver) As IServerChannelSink Implements IServerChannelSinkProvider.CreateSink
		Return New PlainGetSink(oNextProvider.CreateSink(channel))
	End Function

	Public Sub GetChannelData(ByVal channelData As IChannelDataStore) Implements IServerChannelSinkProvider.GetChannelData
	End Sub
End Class

Friend Class PlainGetSink
	Implements IServerChannelSink

	Private oNextSink As IServerChannelSink
	Friend Const BindAddress As String = "127.0.0.1"

	Public Sub New(ByVal oNext As IServerChannelSink)
		oNextSink = oNext
	End Sub

	Public ReadOnly Property NextChannelSink() As IServerChannelSink Implements IServerChannelSink.NextChannelSink
		Get
			Return oNextSink
		End Get
	End Property

	Public ReadOnly Property Properties() As IDictionary Implements IChannelSinkBase.Properties
		Get
			Return Nothing
		End Get
	End Property

	Public Function ProcessMessage(ByVal sinkStack As IServerChannelSinkStack, ByVal requestMsg As IMessage, ByVal requestHeaders As ITransportHeaders, ByVal requestStream As Stream, ByRef responseMsg As IMessage, ByRef responseHeaders As ITransportHeaders, ByRef responseStream As Stream) As ServerProcessing Implements IServerChannelSink.ProcessMessage
		If requestMsg Is Nothing AndAlso CStr(requestHeaders("__RequestVerb")) = "GET" Then
			Dim sUri As String = CStr(requestHeaders("__RequestUri"))
			Dim sText As String
			If sUri.ToLower.Contains("test.asp") Then
				sText = If(requestHeaders(CommonTransportKeys.IPAddress), BindAddress).ToString
			Else
				sText = "DORVODOR document server: " & sUri
			End If
			responseHeaders = New TransportHeaders
			responseHeaders("Content-Type") = "text/plain"
			responseStream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(sText))
			responseMsg = Nothing
			Return ServerProcessing.Complete
		End If
		Return oNextSink.ProcessMessage(sinkStack, requestMsg, requestHeaders, requestStream, responseMsg, responseHeaders, responseStream)
	End Function

	Public Sub AsyncProcessResponse(ByVal sinkStack As IServerResponseChannelSinkStack, ByVal state As Object, ByVal msg As IMessage, ByVal headers As ITransportHeaders, ByVal stream As Stream) Implements IServerChannelSink.AsyncProcessResponse
	End Sub

	Public Function GetResponseStream(ByVal sinkStack As IServerResponseChannelSinkStack, ByVal state As Object, ByVal msg As IMessage, ByVal headers As ITransportHeaders) As Stream Implements IServerChannelSink.GetResponseStream
		Return Nothing
	End Function
End Class
