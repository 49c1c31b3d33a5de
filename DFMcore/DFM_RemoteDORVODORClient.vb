Imports System.Reflection
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Remoting

Public Class DFM_RemoteDORVODORClient
	Implements IDisposable

	''' <summary>
	''' Not used by any member of this class.
	''' </summary>
	Private Constants As New DFM_Constants
	''' <summary>
	''' Every initialization failure is wrapped in a new Exception and passed to DFMex.ThrowEx
	''' instead of being thrown here.
	''' </summary>
	Private DFMex As New DFM_Exception

	''' <summary>
	''' Holds the page text that GetClientIP fetched once in the constructor; reading this property
	''' never contacts the server again.
	''' </summary>
	Public ReadOnly Property ClientIP As String
		Get
			Return sClientIP
		End Get
	End Property

	''' <summary>
	''' Each read runs the initializer, which returns the cached remoting proxy unless the proxy
	''' settings are marked dirty, in which case the channel and proxy are rebuilt first.
	''' </summary>
	Public ReadOnly Property LANLAREL() As PelnoRa.IDFS
		Get
			InitializeLANLAREL()
			Return iLANLAREL
		End Get
	End Property
	Public ReadOnly Property DORVODOR() As PelnoRa.ISSA
		Get
			InitializeDORVODOR()
			Return iDORVODOR
		End Get
	End Property
	Public ReadOnly Property FileDownload() As PelnoRa.IFileDownload
		Get
			InitializeFileDownload()
			Return iFileDownload
		End Get
	End Property
	Public ReadOnly Property FileUpload() As PelnoRa.IFileUpload
		Get
			InitializeFileUpload()
			Return iFileUpload
		End Get
	End Property

	''' <summary>
	''' Fetches "/DORVODOR/test.asp" under the base URL with the process's default credentials and
	''' returns the response body. Any failure, such as a bad URL or an unreachable server, yields
	''' "" rather than an exception.
	''' </summary>
	Public Function GetClientIP(Optional ByVal sBaseURL As String = "") As String
		Dim webClient As New System.Net.WebClient
		Dim webPageContent = ""
		Dim sWebPageURL = ""
		sWebPageURL = sBaseURL & "/DORVODOR/test.asp"

		Try
			'Specify the account that you want the application to run under. To do this, create
			'a CredentialCache object with the correct credentials for the resource being
			'requested.
			webClient.Credentials = System.Net.CredentialCache.DefaultCredentials

			'Download string
			webPageContent = webClient.DownloadString(sWebPageURL)
			webClient.Dispose()
			Return webPageContent
		Catch ex As Exception
			Return ""
		Finally
			webClient.Dispose()
			webClient = Nothing
		End Try
	End Function

	Private objFormatterProperties As New Hashtable
	Private objChannelProperties As New Hashtable
	''' <summary>
	''' Formatter sink, channel and remoting proxies are created lazily and reused until
	''' UnInitializeChannel clears them all.
	''' </summary>
	Private objFormatter As IClientFormatterSinkProvider = Nothing
	Private objChannel As HttpChannel = Nothing
	''' <summary>
	''' Default of 60000 ms applies until the constructor overwrites it; it becomes the channel's
	''' "timeout" property.
	''' </summary>
	Private iTimeOutInMilliseconds As Integer = 60000
	''' <summary>
	''' Only "SOAP" (in any letter case) selects the SOAP formatter; every other value gives binary.
	''' </summary>
	Private sTransportFormat As String = "BINARY"
	Private oProxySettings As PelnoRa.DORVODOR_ProxySettings = Nothing
	Private iLANLAREL As PelnoRa.IDFS = Nothing
	Private iDORVODOR As PelnoRa.ISSA = Nothing
	Private iFileDownload As PelnoRa.IFileDownload = Nothing
	Private iFileUpload As PelnoRa.IFileUpload = Nothing
	Private sClientIP As String = ""
	Private sUrlDORVODOR As String
	Private sDomainName As String = ""
	Private sProxyUserName As String = ""

	''' <summary>
	''' Builds and registers the single HTTP client channel, returning at once if one already
	''' exists. UnInitializeChannel sets the property tables to Nothing, so they are recreated here
	''' before use.
	''' </summary>
	Private Sub InitializeChannel()
		Dim sErrorMsg As String = ""
		Dim oEx As Exception = Nothing

		If IsNothing(objChannel) = False Then
			Exit Sub
		End If

		Try
			If objFormatterProperties Is Nothing Then objFormatterProperties = New Hashtable
			' With includeVersions False, the formatter leaves assembly versions out of serialized
			' type names.
			objFormatterProperties.Item("includeVersions") = False
			If sTransportFormat.ToUpper = "SOAP" Then
				objFormatter = New SoapClientFormatterSinkProvider(objFormatterProperties, New Hashtable)
			Else ' BINARY
				objFormatter = New BinaryClientFormatterSinkProvider(objFormatterProperties, New Hashtable)
			End If
			objFormatter.Next = New DFM_RemoteResponseDrainProvider ' close each response, or Mono keeps the connection

			If objChannelProperties Is Nothing Then objChannelProperties = New Hashtable
			' An empty channel name lets RegisterChannel accept this channel alongside other
			' unnamed ones.
			objChannelProperties.Item("name") = String.Empty
			objChannelProperties.Item("timeout") = Convert.ToString(iTimeOutInMilliseconds) 'Set timeout time of the http channel - in milliseconds
			objChannel = New HttpChannel(objChannelProperties, objFormatter, Nothing)

			' Must run before SetClientChannelProxy, which reads the domain and user parsed here
			' to build proxy credentials.
			ParseDomainName()
			SetClientChannelProxy(objChannel)

			ChannelServices.RegisterChannel(objChannel, False)

		Catch ex As Exception
			' The domain and proxy user are appended only if ParseDomainName got far enough to set
			' them.
			sErrorMsg = "DFM_001, Error while initializing remote DORVODOR channel." & vbCrLf
			If sDomainName <> "" Then sErrorMsg &= "Domain Name : " & sDomainName & vbCrLf
			If sProxyUserName <> "" Then sErrorMsg &= "Proxy User Name : " & sProxyUserName & vbCrLf

			sErrorMsg &= ex.Message

			oEx = ex
		End Try

		If sErrorMsg <> "" Then
			If IsNothing(oEx) = True Then
				DFMex.ThrowEx(New Exception(sErrorMsg))
			Else
				DFMex.ThrowEx(New Exception(sErrorMsg, oEx))
			End If
		End If
	End Sub
	''' <summary>
	''' Runs InitializeDORVODOR first. If the settings were dirty, that call ends in
	''' UnInitializeChannel, which clears iLANLAREL, so this proxy is recreated on the fresh
	''' channel.
	''' </summary>
	Private Sub InitializeLANLAREL()
		Dim sError, sUrlRemoteObject As String
		sError = ""
		sUrlRemoteObject = ""
		Dim oEx As Exception = Nothing


		Try
			InitializeDORVODOR()

			If Not (iLANLAREL Is Nothing) Then

				If oProxySettings.IsDirty = True Then
					UnInitializeChannel()
				Else
					Exit Sub
				End If
			End If

			' Normally returns immediately, because InitializeDORVODOR has already built the
			' channel.
			InitializeChannel()

			sUrlRemoteObject = sUrlDORVODOR & "/DORVODOR/DORVODORRemoteCalls.rem"

			' Activator.GetObject only creates a local proxy. Connection problems show up on the
			' first remote call, not here.
			iLANLAREL = CType(Activator.GetObject(GetType(PelnoRa.IDFS), sUrlRemoteObject, objChannel), PelnoRa.IDFS)
		Catch Ex As Exception
			UnInitializeChannel()

			' A BinaryFormatter version mismatch is reported as DFM_031, meaning the server's DFM
			' version differs from the client's.
			If Ex.Message.StartsWith("BinaryFormatter Version incompatibility.") = True Then
				sError = "DFM_003, Error while initializing remote DORVODOR_iLANLAREL object." & vbCrLf
				sError &= "DFM_031, Missing or incompatible DFM version on remote server." & vbCrLf
			Else
				sError = "DFM_003, Error while initializing remote DORVODOR_iLANLAREL object." & vbCrLf
				sError &= Ex.Message
				If IsNothing(Ex.InnerException) = False Then sError &= vbCrLf & Ex.InnerException.Message
			End If

			oEx = Ex
		End Try

		If sError <> "" Then
			If IsNothing(oEx) = True Then
				DFMex.ThrowEx(New Exception(sError))
			Else
				DFMex.ThrowEx(New Exception(sError, oEx))
			End If
		End If
	End Sub
	''' <summary>
	''' This proxy anchors the others. When the settings are dirty, it tears down the channel and
	''' all proxies, rebuilds them, and makes a real call.
	''' </summary>
	Private Sub InitializeDORVODOR()
		Dim sError, sUrlRemoteObject, sTestConnectionMsg As String
		sError = ""
		sUrlRemoteObject = ""
		sTestConnectionMsg = ""
		Dim oEx As Exception = Nothing

		Try
			If Not (iDORVODOR Is Nothing) Then

				If oProxySettings.IsDirty = True Then
					UnInitializeChannel()
				Else
					Exit Sub
				End If
			End If

			InitializeChannel()

			sUrlRemoteObject = sUrlDORVODOR & "/DORVODOR/DORVODORRemoteCalls.rem"

			iDORVODOR = CType(Activator.GetObject(GetType(PelnoRa.ISSA), sUrlRemoteObject, objChannel), PelnoRa.ISSA)

			If oProxySettings.IsDirty = True Then
				' TestConnection forces a round trip through the new channel and proxy, so bad
				' proxy settings or credentials fail here inside the Try.
				sTestConnectionMsg = iDORVODOR.TestConnection()
			End If
			' Reached only on success. After a failure the flag stays dirty, and the next access
			' rebuilds again.
			oProxySettings.IsDirty = False

		Catch Ex As Exception
			UnInitializeChannel()

			If Ex.Message.StartsWith("BinaryFormatter Version incompatibility.") = True Then
				sError = "DFM_004, Error while initializing remote DORVODOR_iDORVODOR object." & vbCrLf
				sError &= "DFM_031, Missing or incompatible DFM version on remote server." & vbCrLf

				If sDomainName <> "" Then sError &= "Domain Name : " & sDomainName & vbCrLf
				If sProxyUserName <> "" Then sError &= "Proxy User Name : " & sProxyUserName & vbCrLf
			Else
				sError = "DFM_004, Error while initializing remote DORVODOR_iDORVODOR object." & vbCrLf
				sError &= Ex.Message
				If sDomainName <> "" Then sError &= "Domain Name : " & sDomainName & vbCrLf
				If sProxyUserName <> "" Then sError &= "Proxy User Name : " & sProxyUserName & vbCrLf
				If IsNothing(Ex.InnerException) = False Then sError &= vbCrLf & Ex.InnerException.Message
			End If

			oEx = Ex
		End Try

		If sError <> "" Then
			If IsNothing(oEx) = True Then
				DFMex.ThrowEx(New Exception(sError))
			Else
				DFMex.ThrowEx(New Exception(sError, oEx))
			End If
		End If

	End Sub
	''' <summary>
	''' Follows the same pattern as InitializeLANLAREL, but targets the file-transfer endpoint,
	''' which upload shares.
	''' </summary>
	Private Sub InitializeFileDownload()
		Dim sError, sUrlRemoteObject As String
		sError = ""
		sUrlRemoteObject = ""
		Dim oEx As Exception = Nothing

		Try
			InitializeDORVODOR()

			If Not (iFileDownload Is Nothing) Then

				If oProxySettings.IsDirty = True Then
					UnInitializeChannel()
				Else
					Exit Sub
				End If
			End If

			InitializeChannel()

			sUrlRemoteObject = sUrlDORVODOR & "/DORVODOR/DORVODORRemoteFileTransfer.rem"

			iFileDownload = CType(Activator.GetObject(GetType(PelnoRa.IFileDownload), sUrlRemoteObject, objChannel), PelnoRa.IFileDownload)
		Catch Ex As Exception
			UnInitializeChannel()

			sError = "DFM_005, Error while initializing remote DORVODOR_iFileDownload object." & vbCrLf
			sError &= Ex.Message

			oEx = Ex
		End Try

		If sError <> "" Then
			If IsNothing(oEx) = True Then
				DFMex.ThrowEx(New Exception(sError))
			Else
				DFMex.ThrowEx(New Exception(sError, oEx))
			End If
		End If
	End Sub
	''' <summary>
	''' Identical to InitializeFileDownload except for the interface requested from the same
	''' file-transfer URL.
	''' </summary>
	Private Sub InitializeFileUpload()
		Dim sError, sUrlRemoteObject As String
		sError = ""
		sUrlRemoteObject = ""
		Dim oEx As Exception = Nothing

		Try
			InitializeDORVODOR()

			If Not (iFileUpload Is Nothing) Then

				If oProxySettings.IsDirty = True Then
					UnInitializeChannel()
				Else
					Exit Sub
				End If
			End If

			InitializeChannel()

			sUrlRemoteObject = sUrlDORVODOR & "/DORVODOR/DORVODORRemoteFileTransfer.rem"

			iFileUpload = CType(Activator.GetObject(GetType(PelnoRa.IFileUpload), sUrlRemoteObject, objChannel), PelnoRa.IFileUpload)
		Catch Ex As Exception
			UnInitializeChannel()

			sError = "DFM_006, Error while initializing remote DORVODOR_iFileUpload object." & vbCrLf
			sError &= Ex.Message

			oEx = Ex
		End Try

		If sError <> "" Then
			If IsNothing(oEx) = True Then
				DFMex.ThrowEx(New Exception(sError))
			Else
				DFMex.ThrowEx(New Exception(sError, oEx))
			End If
		End If
	End Sub
	''' <summary>
	''' Clears all four proxies first so none keeps pointing at a channel that is about to be
	''' unregistered.
	''' </summary>
	Private Sub UnInitializeChannel()
		Dim sErrorMsg As String = ""
		Dim oEx As Exception = Nothing

		iLANLAREL = Nothing
		iDORVODOR = Nothing
		iFileDownload = Nothing
		iFileUpload = Nothing

		Try
			If Not (objChannel Is Nothing) Then
				Try
					' A RemotingException, raised for example when the channel is not registered,
					' is ignored. Repeated calls, such as Dispose after a failed initialization,
					' therefore don't raise.
					ChannelServices.UnregisterChannel(CType(objChannel, IChannel))
				Catch oEx1 As RemotingException
					' do nothing
				End Try
				objChannel = Nothing
			End If

			objFormatter = Nothing
			objFormatterProperties = Nothing
			objChannelProperties = Nothing

		Catch ex As Exception
			sErrorMsg = "DFM_002, Error while uninitializing remote DORVODOR channel." & vbCrLf
			sErrorMsg &= ex.Message

			oEx = ex
		End Try

		If sErrorMsg <> "" Then
			If IsNothing(oEx) = True Then
				DFMex.ThrowEx(New Exception(sErrorMsg))
			Else
				DFMex.ThrowEx(New Exception(sErrorMsg, oEx))
			End If
		End If
	End Sub

	''' <summary>
	''' Splits the proxy user name into domain and user. For example, "//dom/usr" loses "//", turns
	''' "/" into "\", and gives domain "dom" and user "usr". Without a separator, the domain is ""
	''' and the user is the original, unstripped UserName.
	''' </summary>
	Private Sub ParseDomainName()
		Dim sAllDomainNameComponents As String

		sAllDomainNameComponents = oProxySettings.UserName
		sAllDomainNameComponents = sAllDomainNameComponents.Replace("\\", "")
		sAllDomainNameComponents = sAllDomainNameComponents.Replace("//", "")
		sAllDomainNameComponents = sAllDomainNameComponents.Replace("/", "\")

		If sAllDomainNameComponents.Contains("\") Then
			sDomainName = sAllDomainNameComponents.Substring(0, sAllDomainNameComponents.IndexOf("\"))
			sProxyUserName = sAllDomainNameComponents.Substring(sAllDomainNameComponents.IndexOf("\") + 1)
		Else
			sDomainName = ""
			sProxyUserName = oProxySettings.UserName
		End If
	End Sub
	''' <summary>
	''' Installs a WebProxy with credentials on an already-built HttpChannel. If the proxy URL is
	''' empty, the channel keeps its default proxy behaviour.
	''' </summary>
	Private Sub SetClientChannelProxy(ByRef channel As HttpChannel)
		Dim oFieldInfo As FieldInfo = Nothing
		Dim oClientChannel As HttpClientChannel = Nothing
		Dim oProxyObject As System.Net.WebProxy = Nothing
		Dim oFieldInfoClientChannel As FieldInfo = Nothing

		Try
			If oProxySettings.URL = "" Then
				Exit Sub
			End If

			' A port of 0 means none was configured, so the URL alone (which may carry its own
			' port) is used.
			If oProxySettings.Port = 0 Then
				oProxyObject = New System.Net.WebProxy(oProxySettings.URL)
			Else
				oProxyObject = New System.Net.WebProxy(oProxySettings.URL, oProxySettings.Port)
			End If

			' Credentials are attached only when a user name exists, and the domain is passed only
			' when ParseDomainName found one.
			If sProxyUserName <> "" Then
				If sDomainName = "" Then
					oProxyObject.Credentials = New System.Net.NetworkCredential(sProxyUserName, oProxySettings.Password)
				Else
					oProxyObject.Credentials = New System.Net.NetworkCredential(sProxyUserName, oProxySettings.Password, sDomainName)
				End If
			End If

			' The proxy is written into the non-public _clientChannel and _proxyObject fields by
			' reflection. This depends on those field names existing in the runtime's HttpChannel
			' and HttpClientChannel.
			oFieldInfo = channel.GetType.GetField("_clientChannel", BindingFlags.NonPublic Or BindingFlags.Instance)
			oClientChannel = oFieldInfo.GetValue(channel)

			oFieldInfoClientChannel = oClientChannel.GetType.GetField("_proxyObject", BindingFlags.NonPublic Or BindingFlags.Instance)
			oFieldInfoClientChannel.SetValue(oClientChannel, oProxyObject)
		Finally
			oFieldInfo = Nothing
			oClientChannel = Nothing
			oFieldInfoClientChannel = Nothing
			oProxyObject = Nothing
		End Try
	End Sub

	''' <summary>
	''' Only stores settings and fetches the client page; no channel or proxy is created until a
	''' property is first read.
	''' </summary>
	Public Sub New(ByVal sUrl_DORVODOR As String, ByVal iTimeOut_Milliseconds As Integer, ByVal sTransport_Format As String, ByRef oProxy_Settings As PelnoRa.DORVODOR_ProxySettings)
		sUrlDORVODOR = sUrl_DORVODOR
		iTimeOutInMilliseconds = iTimeOut_Milliseconds
		sTransportFormat = sTransport_Format
		oProxySettings = oProxy_Settings
		sClientIP = GetClientIP(sUrlDORVODOR)

	End Sub

	''' <summary>
	''' Unregisters the channel and drops all proxies. A later property read would build them again.
	''' </summary>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		UnInitializeChannel()
	End Sub
End Class
