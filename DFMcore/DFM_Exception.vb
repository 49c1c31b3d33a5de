Option Strict On

''' <summary>
''' Tidies error texts, logs them and rethrows them. LogPath and LogPrefix control the log entry.
''' </summary>
Public Class DFM_Exception

    ''' <summary>
    ''' Stores the User Readable Messages for this class
    ''' </summary>
    ''' DFM_ExceptionMessages
    Public Messages As DFM_ExceptionMessages
    Private sLogPath As String = ""
    Private sLogPrefix As String = ""
    ''' <summary>
    ''' Creates a new instance of the DFM_Exception Class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
    Public Property LogPath() As String
        Get
            Return Me.sLogPath
        End Get
        Set(ByVal value As String)
            Me.sLogPath = value
        End Set
    End Property
    Public Property LogPrefix() As String
        Get
            Return Me.sLogPrefix
        End Get
        Set(ByVal value As String)
            Me.sLogPrefix = value
        End Set
    End Property
    ''' <summary>
    ''' Derive if this object is being run as a COM Object or from Visual Basic.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Returns true or false based on whether the assembly is loaded through COM Interop.</remarks>
    Public ReadOnly Property UsingComInterop() As Boolean
        Get
            ' COM use is inferred only from the assembly's load path containing this folder,
            ' compared case-insensitively. Any other location counts as non-COM.
            If System.Reflection.Assembly.GetExecutingAssembly.Location.ToLower.Contains("\application data\assembly\") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Throws a New Exception
    ''' </summary>
    ''' <param name="exNew"></param>
    ''' <remarks>A consolidated call to keep code tidy</remarks>
    Public Sub ThrowEx(ByVal exNew As Exception)
        ' Logged before throwing, since the throw ends the method. Logging failures are swallowed
        ' and never stop the throw.
        Call LogException(exNew.Message & vbCrLf & exNew.ToString)
        If UsingComInterop Then
            ' COM callers get a plain ApplicationException whose text carries the original message
            ' and ToString, joined by " || ".
            Throw New System.ApplicationException(exNew.Message & " || " & exNew.ToString)
        Else
            Throw exNew
        End If
    End Sub
    Public Function FormatMessage(ByVal sMessage As String) As String

        ' stores the starting string
        Dim sTxt As String = ""
        Dim sTmp As String = ""
        Dim sRtn As String = ""
        Dim sTest As String = ""

        ' Drops "DORVODOR_" or "DFM_" plus any three characters, a comma and one whitespace. Example:
        ' "DFM_abc, Failed" gives "Failed".
        sTxt = System.Text.RegularExpressions.Regex.Replace(sMessage, "(DORVODOR_...,\s|DFM_...,\s)", "")

        ' CRLF becomes one marker character so Split can take a Char. A "û" already in the text
        ' also splits there.
        sTxt = sTxt.Replace(vbCrLf, "û")
        ' splits the string into sections
        For Each sTest In sTxt.Split(CChar("û"))
            ' Only consecutive repeats are dropped. Leading empty lines go too, since sRtn starts
            ' empty. Every kept line ends with CRLF, so "A,A,B" gives "A CRLF B CRLF".
            If sTest <> sRtn Then
                sTmp &= sTest & vbCrLf
            End If
            sRtn = sTest
        Next sTest

        Return sTmp

    End Function
    Public Sub ShowException(ByVal sMessage As String, ByVal sDetails As String)

        Dim frmEx As New frmShowMessage
        ' Set Header
        frmEx.Text = "DFM Exception"
        frmEx.lblHeader.Text = "A Handled DFM Exception has Occured"
        ' Show Message
        frmEx.Message = sMessage
        frmEx.Details = sDetails
        frmEx.ShowDialog()
        frmEx.Dispose()

    End Sub
    ''' <summary>
    ''' Logs exceptions to file, so we have a record of unhandled exceptions
    ''' </summary>
    ''' <param name="sLogText">The text string to write to file with the exception</param>
    ''' <remarks></remarks>
    Public Sub LogException(ByVal sLogText As String)

        Dim sLogString As String = ""

        ' Writes only when LogPath is an existing directory, appending to DFM.log. Each entry is a
        ' separator, the optional prefix, the local time and the text.
        Try
            ' Log the Exception to file
            If System.IO.Directory.Exists(sLogPath) Then
                ' Create the Log String
                sLogString &= "-------------------------------------------------" & vbCrLf
                If sLogPrefix <> "" Then sLogString &= sLogPrefix & vbCrLf
                sLogString &= System.DateTime.Now.ToString & vbCrLf
                sLogString &= sLogText & vbCrLf
                ' Write to File
                My.Computer.FileSystem.WriteAllText(System.IO.Path.Combine(sLogPath, "DFM.log"), sLogString, True)
            End If

        Catch ex As Exception
            ' Don't throw an ex if this doesn't work (although where'd we put it?!)

        End Try
    End Sub

End Class
