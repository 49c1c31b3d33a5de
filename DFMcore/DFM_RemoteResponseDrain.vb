Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Messaging

''' <summary>
''' Client channel sink placed after the formatter: it reads each HTTP response into memory and closes it,
''' so the connection goes back to the pool (under Mono an open response holds the connection, and after
''' two calls to a host every further call waits for the timeout).
''' </summary>
Friend Class DFM_RemoteResponseDrainProvider
	Implements IClientChannelSinkProvider

	''' <summary>
	''' Next provider in the chain; CreateSink builds its sink first and wraps it.
	''' </summary>
	Private oNextProvider As IClientChannelSinkProvider

	Public Property [Next]() As IClientChannelSinkProvider Implements IClientChannelSinkProvider.Next
		Get
			Return oNextProvider
		End Get
		Set(ByVal value As IClientChannelSinkProvider)
			oNextProvider = value
		End Set
	End Property

	Public Function CreateSink(ByVal channel As IChannelSender, ByVal url As String, ByVal remoteChannelData As Object) As IClientChannelSink Implements IClientChannelSinkProvider.CreateSink
		' The sink below is created first. If it yields Nothing, no drain sink is made, so the
		' chain never holds a wrapper around nothing.
		Dim oNextSink As IClientChannelSink = oNextProvider.CreateSink(channel, url, remoteChannelData)
		If oNextSink Is Nothing Then Return Nothing
		Return New DFM_RemoteResponseDrainSink(oNextSink)
	End Function
End Class

Friend Class DFM_RemoteResponseDrainSink
	Implements IClientChannelSink

	Private oNextSink As IClientChannelSink

	Public Sub New(ByVal oNext As IClientChannelSink)
		oNextSink = oNext
	End Sub

	Public ReadOnly Property NextChannelSink() As IClientChannelSink Implements IClientChannelSink.NextChannelSink
		Get
			Return oNextSink
		End Get
	End Property

	Public ReadOnly Property Properties() As IDictionary Implements IChannelSinkBase.Properties
		Get
			Return Nothing
		End Get
	End Property

	Public Sub ProcessMessage(ByVal msg As IMessage, ByVal requestHeaders As ITransportHeaders, ByVal requestStream As Stream, ByRef responseHeaders As ITransportHeaders, ByRef responseStream As Stream) Implements IClientChannelSink.ProcessMessage
		' On the synchronous path the whole call runs in the sinks below; only then is the
		' returned response stream copied and replaced.
		oNextSink.ProcessMessage(msg, requestHeaders, requestStream, responseHeaders, responseStream)
		If responseStream Is Nothing Then Exit Sub
		Dim oMemory As New MemoryStream
		Try
			responseStream.CopyTo(oMemory)
		Finally
			' Closing in Finally releases the transport stream even when the copy throws. The
			' exception still propagates after the close.
			responseStream.Close()
		End Try
		' The copy leaves the position at the end; without the rewind the formatter above would
		' read an empty response.
		oMemory.Position = 0
		' Callers above receive the in-memory copy through the ByRef parameter instead of the
		' transport stream.
		responseStream = oMemory
	End Sub

	Public Sub AsyncProcessRequest(ByVal sinkStack As IClientChannelSinkStack, ByVal msg As IMessage, ByVal headers As ITransportHeaders, ByVal stream As Stream) Implements IClientChannelSink.AsyncProcessRequest
		' Forwards without pushing this sink onto sinkStack, so asynchronous responses are not
		' drained here.
		oNextSink.AsyncProcessRequest(sinkStack, msg, headers, stream)
	End Sub

	Public Sub AsyncProcessResponse(ByVal sinkStack As IClientResponseChannelSinkStack, ByVal state As Object, ByVal headers As ITransportHeaders, ByVal stream As Stream) Implements IClientChannelSink.AsyncProcessResponse
		sinkStack.AsyncProcessResponse(headers, stream)
	End Sub

	Public Function GetRequestStream(ByVal msg As IMessage, ByVal headers As ITransportHeaders) As Stream Implements IClientChannelSink.GetRequestStream
		Return oNextSink.GetRequestStream(msg, headers)
	End Function
End Class
