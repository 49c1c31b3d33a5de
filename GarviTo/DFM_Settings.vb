''' <summary>
''' Holds the client's user preferences in Shared fields, so every instance and every caller sees
''' one copy per process. The constructor fills them from the current user's registry key, and the
''' properties read and change them afterwards. Until an instance has been constructed, the
''' properties return the field initializers. Setters write back with SaveSetting, which stores
''' strings under HKCU\Software\VB and VBA Program Settings, the same area the constructor reads. So
''' a saved value comes back on the next construction. Eight display setters persist only when
''' AllowServerOverride is False; all the other setters always persist.
''' </summary>
Public Class DFM_Settings
    Public Core As New DFMcore.DFM_CoreSettings
#Region "Member Variables"
    ''' <summary>
    ''' These initializers are the defaults. They stay in effect when the registry key is missing,
    ''' and they match the fallback passed to each GetValue call in the constructor.
    ''' </summary>
    Private Shared bAutoExpandFolders As Boolean = False
    Private Shared bShowAllDocuments As Boolean = False
    Private Shared bShowRevise As Boolean = False
    Private Shared bShowOpen As Boolean = True
    Private Shared bShowEdit As Boolean = True
    Private Shared bShowExtract As Boolean = True
    Private Shared bShowSubmitChanges As Boolean = True
    Private Shared bShowUndoCheckOut As Boolean = True
    Private Shared bShowView As Boolean = False
    Private Shared sThumbnailSize As String = "100%"

    ''' <summary>
    ''' Kept in memory as the enum but stored in the registry as the enum's name, such as
    ''' "Design_Format".
    ''' </summary>
    Private Shared oViewAction As ViewActionType = ViewActionType.Automatic
    Private Shared bViewActionIncludeAdvanced As Boolean = False

    Private Shared bSyncViewable As Boolean = True
    Private Shared bSyncPrintable As Boolean = False
    Private Shared bSyncDesign As Boolean = True
    Private Shared bPromptToSaveSyncs As Boolean = True

    Private Shared bAccumulateErrors As Boolean = True
    Private Shared iMaxErrors As Integer = 5
    ''' <summary>
    ''' When True, which is the default, the display setters only change memory. The next
    ''' construction then reloads the old registry values over those changes.
    ''' </summary>
    Private Shared bAllowServerOverride As Boolean = True
#End Region
    ''' <summary>
    ''' The member names are the registry strings. ToString produces them and ViewActionFromString
    ''' matches against them, so renaming a member breaks values that are already stored.
    ''' </summary>
    Public Enum ViewActionType
        Automatic = 0
        Printable_Format
        Design_Format
    End Enum
    ''' <summary>
    ''' Every construction re-reads the registry and overwrites all Shared fields, including changes
    ''' made in memory that were never saved.
    ''' </summary>
    Public Sub New()
        ' Get settings from registry
        Dim oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\VB and VBA Program Settings\\Garvador DFM\\DFM_LooseFileClient")
        ' A missing key, for example a user who has never saved any setting, leaves every field at
        ' its initializer.
        If oKey IsNot Nothing Then
            ' CBool accepts the "True"/"False" strings that the setters write through
            ' Value.ToString. The string defaults here follow the same format.
            bAutoExpandFolders = CBool(oKey.GetValue("AutoExpandFolder", "False"))
            bShowAllDocuments = CBool(oKey.GetValue("ShowNonFileShareItems", "False"))
            bShowRevise = CBool(oKey.GetValue("cMenuShowRevise", "False"))
            bShowOpen = CBool(oKey.GetValue("cMenuShowOpen", "True"))
            bShowEdit = CBool(oKey.GetValue("cMenuShowEdit", "True"))
            bShowExtract = CBool(oKey.GetValue("cMenuShowExtract", "True"))
            bShowSubmitChanges = CBool(oKey.GetValue("cMenuShowSubmit", "True"))
            bShowUndoCheckOut = CBool(oKey.GetValue("cMenuShowUndoCheckOut", "True"))
            bShowView = CBool(oKey.GetValue("cMenuShowView", "False"))

            bAllowServerOverride = CBool(oKey.GetValue("AllowServerOverride", "True"))

            ' A stored value is not checked beyond the blank test below, so text such as "abc" is
            ' kept as it is.
            sThumbnailSize = CType(oKey.GetValue("ThumbnailSize", "100%"), String)
            ' An empty or all-whitespace value would give no usable size, so it falls back to
            ' "100%".
            If sThumbnailSize.Trim = "" Then
                sThumbnailSize = "100%"
            End If

            Dim sViewAction As String = CType(oKey.GetValue("ViewAction", ViewActionType.Automatic.ToString), String)
            ' Any text that isn't an exact enum name ends up as Automatic instead of failing.
            oViewAction = ViewActionFromString(sViewAction)

            bViewActionIncludeAdvanced = CBool(oKey.GetValue("ViewActionIncludeAdvanced", "False"))

            bSyncViewable = CBool(oKey.GetValue("SyncViewable", "True"))
            bSyncPrintable = CBool(oKey.GetValue("SyncPrintable", "False"))
            bSyncDesign = CBool(oKey.GetValue("SyncDesign", "True"))
            bPromptToSaveSyncs = CBool(oKey.GetValue("PromptSaveSync", "True"))

            bAccumulateErrors = CBool(oKey.GetValue("AccumulateErrors", "True"))
            ' TryParse sets iMaxErrors to 0 when it fails. For a stored value of "five" the field
            ' would become 0, so the explicit reset to 5 is needed.
            If Integer.TryParse(oKey.GetValue("MaxErrors", 5).ToString, iMaxErrors) = False Then
                iMaxErrors = 5
            End If

            ' Closing the key releases the registry handle; the values already read stay in the
            ' fields.
            oKey.Close()
            oKey = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Maps a stored name back to the enum by comparing it with each member's ToString. For example
    ''' "Printable_Format" gives Printable_Format, while "Printable" or an empty string falls to
    ''' Case Else and gives Automatic.
    ''' </summary>
    Public Shared Function ViewActionFromString(ByVal sViewAction As String) As ViewActionType
        Select Case sViewAction
            Case ViewActionType.Automatic.ToString
                Return ViewActionType.Automatic
            Case ViewActionType.Printable_Format.ToString
                Return ViewActionType.Printable_Format
            Case ViewActionType.Design_Format.ToString
                Return ViewActionType.Design_Format
            Case Else
                Return ViewActionType.Automatic
        End Select
    End Function

#Region "Properties"
    Public Shared Property AllowServerOverride() As Boolean
        Get
            Return bAllowServerOverride
        End Get
        Set(ByVal value As Boolean)
            bAllowServerOverride = value
            ' This flag itself is always persisted, so turning it off takes effect for the gated
            ' setters below and is remembered on later runs.
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "AllowServerOverride", value.ToString)
        End Set
    End Property
    Public Shared Property AutoExpandFolders() As Boolean
        Get
            Return bAutoExpandFolders
        End Get
        Set(ByVal Value As Boolean)
            bAutoExpandFolders = Value
            ' Persisting only when server override is off means that, with the default True, this
            ' change lasts only until the next construction reloads the registry.
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "AutoExpandFolder", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property cMenuShowEdit() As Boolean
        Get
            Return bShowEdit
        End Get
        Set(ByVal Value As Boolean)
            bShowEdit = Value
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "cMenuShowEdit", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property cMenuShowExtract() As Boolean
        Get
            Return bShowExtract
        End Get
        Set(ByVal Value As Boolean)
            bShowExtract = Value
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "cMenuShowExtract", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property cMenuShowOpen() As Boolean
        Get
            Return bShowOpen
        End Get
        Set(ByVal Value As Boolean)
            bShowOpen = Value
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "cMenuShowOpen", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property cMenuShowRevise() As Boolean
        Get
            Return bShowRevise
        End Get
        Set(ByVal Value As Boolean)
            bShowRevise = Value
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "cMenuShowRevise", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property cMenuShowSubmitChanges() As Boolean
        Get
            Return bShowSubmitChanges
        End Get
        Set(ByVal Value As Boolean)
            bShowSubmitChanges = Value
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "cMenuShowSubmit", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property cMenuShowUndoCheckOut() As Boolean
        Get
            Return bShowUndoCheckOut
        End Get
        Set(ByVal Value As Boolean)
            bShowUndoCheckOut = Value
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "cMenuShowUndoCheckOut", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property cMenuShowView() As Boolean
        Get
            Return bShowView
        End Get
        Set(ByVal Value As Boolean)
            bShowView = Value
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "cMenuShowView", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property ShowAllDocuments() As Boolean
        Get
            Return bShowAllDocuments
        End Get
        Set(ByVal Value As Boolean)
            bShowAllDocuments = Value
            If bAllowServerOverride = False Then
                SaveSetting("Garvador DFM", "DFM_LooseFileClient", "ShowNonFileShareItems", Value.ToString)
            End If
        End Set
    End Property
    Public Shared Property ThumbnailSize As String
        Get
            Return sThumbnailSize
        End Get
        Set(ByVal value As String)
            sThumbnailSize = value
            ' No blank check happens here. A blank size is saved as it is and replaced with "100%"
            ' only when the constructor next loads it.
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "ThumbnailSize", value.ToString)
        End Set
    End Property

    Public Shared Property ViewAction() As ViewActionType
        Get
            Return oViewAction
        End Get
        Set(ByVal value As ViewActionType)
            oViewAction = value
            ' value.ToString writes the member name, which ViewActionFromString turns back into
            ' the same member on load.
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "ViewAction", value.ToString)
        End Set
    End Property
    Public Shared Property ViewActionIncludeAdvanced() As Boolean
        Get
            Return bViewActionIncludeAdvanced
        End Get
        Set(ByVal Value As Boolean)
            bViewActionIncludeAdvanced = Value
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "ViewActionIncludeAdvanced", Value.ToString)
        End Set
    End Property
    Public Shared Property SyncViewable() As Boolean
        Get
            Return bSyncViewable
        End Get
        Set(ByVal Value As Boolean)
            bSyncViewable = Value
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "SyncViewable", Value.ToString)
        End Set
    End Property

    Public Shared Property SyncPrintable() As Boolean
        Get
            Return bSyncPrintable
        End Get
        Set(ByVal Value As Boolean)
            bSyncPrintable = Value
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "SyncPrintable", Value.ToString)
        End Set
    End Property
    Public Shared Property SyncDesign() As Boolean
        Get
            Return bSyncDesign
        End Get
        Set(ByVal Value As Boolean)
            bSyncDesign = Value
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "SyncDesign", Value.ToString)
        End Set
    End Property
    Public Shared Property PromptSaveSync() As Boolean
        Get
            Return bPromptToSaveSyncs
        End Get
        Set(ByVal value As Boolean)
            bPromptToSaveSyncs = value
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "PromptSaveSync", value.ToString)
        End Set
    End Property

    Public Shared Property AccumulateErrors() As Boolean
        Get
            Return bAccumulateErrors
        End Get
        Set(ByVal Value As Boolean)
            bAccumulateErrors = Value
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "AccumulateErrors", Value.ToString)
        End Set
    End Property
    Public Shared Property MaxErrors() As Integer
        Get
            Return iMaxErrors
        End Get
        Set(ByVal Value As Integer)
            iMaxErrors = Value
            ' Any integer, including 0 or a negative number, is stored as written; the load only
            ' falls back to 5 when the stored text won't parse.
            SaveSetting("Garvador DFM", "DFM_LooseFileClient", "MaxErrors", Value.ToString)
        End Set
    End Property
#End Region
End Class
