Imports System.IO

''' <summary>
''' Reads and writes the client's own files: the settings (DFM_Settings.XML in the user's
''' application data, folder "Garvador DFM") and the design index (DesignIndex.XML under
''' DesignSpacePath). Both are DataSet XML files with their schema and an XMLVersion.
''' GarviTo.DFM_FileOps adds the design files.
''' </summary>
Public Class DFM_CoreFileOps

    ''' <summary>
    ''' Key handed to EncryptText and DecryptText for every stored password. Saving and loading must
    ''' use the same value, or the passwords read back will not match what was saved.
    ''' </summary>
    Protected sKey As String = ""
    Public DFMex As New DFM_Exception

    Private oParentSettingsCore As DFM_CoreSettings
    Private oParentTablesDesignIndex As DFM_TablesDesignIndex

    ''' <summary>
    ''' Loading compares the file's XMLVersion to this text exactly, so "1.0" passes and "1.1" is
    ''' rejected with DFM_087. Changing it makes every existing settings file unreadable.
    ''' </summary>
    Private Const SettingsXMLVersion As String = "1.0"
    ''' <summary>
    ''' Checked the same way against the DesignIndex table, so a change here makes existing index
    ''' files fail with DFM_071.
    ''' </summary>
    Private Const DesignIndexXMLVersion As String = "1.0"

    Public Property ParentSettingsCore() As DFM_CoreSettings
        Get
            Return oParentSettingsCore
        End Get
        Set(ByVal Value As DFM_CoreSettings)
            oParentSettingsCore = Value
        End Set
    End Property

    Public Property ParentTablesDesignIndex() As DFM_TablesDesignIndex
        Get
            Return oParentTablesDesignIndex
        End Get
        Set(ByVal Value As DFM_TablesDesignIndex)
            oParentTablesDesignIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' The design space of the settings, with no trailing separator.
    ''' </summary>
    Public ReadOnly Property DesignSpacePath() As String
        Get
            ' Needs ParentSettingsCore to be set first.
            Return ParentSettingsCore.DesignSpacePath
        End Get
    End Property

    Private ReadOnly Property SettingsFile() As String
        Get
            ' Kept per user in the application data folder, apart from the design space, so it is
            ' found before DesignSpacePath is known.
            Return Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Garvador DFM"), "DFM_Settings.XML")
        End Get
    End Property

    Private ReadOnly Property DesignIndexFile() As String
        Get
            ' Follows the current DesignSpacePath, so changing the path in the settings points
            ' both load and save at a different index file.
            Return Path.Combine(DesignSpacePath, "DesignIndex.XML")
        End Get
    End Property

#Region " Settings "

    ''' <summary>
    ''' Fills ParentSettingsCore from the settings file. Without a file the defaults stay, and
    ''' DesignSpacePath defaults to "DFM Storage" in the user's documents. Passwords are stored
    ''' encrypted with the key. Throws DFM_087 for a file of another version.
    ''' </summary>
    Public Sub LoadSettingsXML()
        Dim oDS As New DataSet
        Dim oRow As DataRow

        ' Reset first, so a missing file, or a file without some columns, leaves the defaults
        ' (Timeout 60000, PacketSize 50000, "BINARY"), and servers from an earlier load are not
        ' kept alongside the new ones.
        ParentSettingsCore.ClearAll()
        ParentSettingsCore.XMLVersion = SettingsXMLVersion

        If File.Exists(SettingsFile) Then
            Try
                ' ReadSchema uses the schema that SaveSettingsXML writes, so Timeout, PacketSize
                ' and Proxy_Port come back as integers.
                oDS.ReadXml(SettingsFile, XmlReadMode.ReadSchema)
            Catch ex As Exception
                ' The read error is kept as the inner exception.
                DFMex.ThrowEx(New Exception(DFM_ExceptionMessages.DFM_087_ErrorLoadingSettingsXML, ex))
            End Try
            ' OrElse stops at the first failed test, so Rows(0) is read only when the table exists
            ' with exactly one row.
            If Not oDS.Tables.Contains("Settings") OrElse oDS.Tables("Settings").Rows.Count <> 1 _
               OrElse DFM_Core.Functions.Database.GetStringFieldFromRow(oDS.Tables("Settings").Rows(0), "XMLVersion") <> SettingsXMLVersion Then
                DFMex.ThrowEx(New Exception(DFM_ExceptionMessages.DFM_087_ErrorLoadingSettingsXML))
            End If

            oRow = oDS.Tables("Settings").Rows(0)
            With ParentSettingsCore
                ' Each value goes through its setter. A stored "C:\Designs\" loads as
                ' "C:\Designs", a Timeout of 2500 loads as 10000, and any TransportFormat other
                ' than SOAP becomes "BINARY".
                .DesignSpacePath = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "DesignSpacePath")
                .DORVODOR_Display_Name = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "DORVODOR_Display_Name")
                .DORVODOR_URL = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "DORVODOR_URL")
                .LANLAREL_ID = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "LANLAREL_ID")
                .LANLAREL_Display_Name = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "LANLAREL_Display_Name")
                .UserName = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "UserName")
                .UserPassword = DFM_Core.Functions.DecryptText(DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "UserPassword"), sKey)
                .Timeout = DFM_Core.Functions.Database.GetIntegerFieldFromRow(oRow, "Timeout")
                .PacketSize = DFM_Core.Functions.Database.GetIntegerFieldFromRow(oRow, "PacketSize")
                .TransportFormat = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "TransportFormat")
                .ProxySettings.URL = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "Proxy_URL")
                .ProxySettings.Port = DFM_Core.Functions.Database.GetIntegerFieldFromRow(oRow, "Proxy_Port")
                .ProxySettings.UserName = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "Proxy_UserName")
                .ProxySettings.Password = DFM_Core.Functions.DecryptText(DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "Proxy_Password"), sKey)
                ' Set only after all four proxy fields are written, so the last state here is
                ' False.
                .ProxySettings.IsDirty = False
            End With

            ' The server table is optional. A file without it loads with no servers added.
            If oDS.Tables.Contains("DORVODOR_Servers") Then
                For Each oRow In oDS.Tables("DORVODOR_Servers").Rows
                    Dim oServer As New PelnoRa.DORVODOR_Servers_Row
                    oServer.DORVODOR_ID = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "DORVODOR_ID")
                    oServer.Display_Name = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "Display_Name")
                    oServer.DORVODOR_URL = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "DORVODOR_URL")
                    oServer.UserName = DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "UserName")
                    oServer.UserPassword = DFM_Core.Functions.DecryptText(DFM_Core.Functions.Database.GetStringFieldFromRow(oRow, "UserPassword"), sKey)
                    ParentSettingsCore.DORVODOR_Servers.Add(oServer)
                Next
            End If
        End If

        ' Runs after a file is loaded as well, so a saved empty path also falls back to the
        ' documents folder.
        If ParentSettingsCore.DesignSpacePath = "" Then
            ParentSettingsCore.DesignSpacePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DFM Storage")
        End If
    End Sub

    Public Sub SaveSettingsXML()
        Dim oDS As New DataSet("DFMSettings")
        Dim dtSettings As DataTable = oDS.Tables.Add("Settings")
        Dim dtServers As DataTable = oDS.Tables.Add("DORVODOR_Servers")
        Dim sColumn As String

        ' Rows.Add with an Object array fills columns by position. The string columns are added
        ' first and the integer ones after, so the array must follow that same order.
        For Each sColumn In New String() {"XMLVersion", "DesignSpacePath", "DORVODOR_Display_Name", "DORVODOR_URL", "LANLAREL_ID", "LANLAREL_Display_Name", "UserName", "UserPassword", "TransportFormat", "Proxy_URL", "Proxy_UserName", "Proxy_Password"}
            dtSettings.Columns.Add(sColumn, GetType(String))
        Next
        For Each sColumn In New String() {"Timeout", "PacketSize", "Proxy_Port"}
            dtSettings.Columns.Add(sColumn, GetType(Integer))
        Next
        For Each sColumn In New String() {"DORVODOR_ID", "Display_Name", "DORVODOR_URL", "UserName", "UserPassword"}
            dtServers.Columns.Add(sColumn, GetType(String))
        Next

        With ParentSettingsCore
            ' Values match the column order: the twelve strings in declared order, then Timeout,
            ' PacketSize and Proxy_Port. Both passwords are encrypted with sKey before being
            ' written.
            dtSettings.Rows.Add(New Object() {SettingsXMLVersion, .DesignSpacePath, .DORVODOR_Display_Name, .DORVODOR_URL, .LANLAREL_ID, .LANLAREL_Display_Name, .UserName, DFM_Core.Functions.EncryptText(.UserPassword, sKey), .TransportFormat, _
                                              .ProxySettings.URL, .ProxySettings.UserName, DFM_Core.Functions.EncryptText(.ProxySettings.Password, sKey), .Timeout, .PacketSize, .ProxySettings.Port})
            For Each oServer As PelnoRa.DORVODOR_Servers_Row In .DORVODOR_Servers
                dtServers.Rows.Add(New Object() {oServer.DORVODOR_ID, oServer.Display_Name, oServer.DORVODOR_URL, oServer.UserName, DFM_Core.Functions.EncryptText(oServer.UserPassword, sKey)})
            Next
            ' Stamps the in-memory settings with the version just written, so they agree with the
            ' file.
            .XMLVersion = SettingsXMLVersion
            .ProxySettings.IsDirty = False
        End With

        ' Creates the application data subfolder on first save. No error is raised if the folder
        ' already exists.
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile))
        ' The schema is written inline so that LoadSettingsXML can read with ReadSchema.
        oDS.WriteXml(SettingsFile, XmlWriteMode.WriteSchema)
    End Sub

#End Region

#Region " Design Index "

    ''' <summary>
    ''' Loads the five design-index tables from DesignIndex.XML. Without a file a blank index of
    ''' the current version is created and saved. Throws DFM_071 for a file of another version and
    ''' DFM_076 for a file that can not be read.
    ''' </summary>
    Public Sub LoadDesignIndexXML()
        Dim oDS As New DataSet

        ' A missing index is replaced at once by a blank one saved to disk, which also creates the
        ' design space folder. The next load then finds a file of the current version.
        If Not File.Exists(DesignIndexFile) Then
            ParentTablesDesignIndex.ClearAll()
            ParentTablesDesignIndex.sXMLVersion = DesignIndexXMLVersion
            SaveDesignIndexXML()
            Exit Sub
        End If

        Try
            oDS.ReadXml(DesignIndexFile, XmlReadMode.ReadSchema)
        Catch ex As Exception
            DFMex.ThrowEx(New Exception(DFM_ExceptionMessages.DFM_076_ErrorParsingDesignIndexXML, ex))
        End Try

        ' Same three tests as the settings load, here on the single-row DesignIndex table.
        If Not oDS.Tables.Contains("DesignIndex") OrElse oDS.Tables("DesignIndex").Rows.Count <> 1 _
           OrElse DFM_Core.Functions.Database.GetStringFieldFromRow(oDS.Tables("DesignIndex").Rows(0), "XMLVersion") <> DesignIndexXMLVersion Then
            DFMex.ThrowEx(New Exception(DFM_ExceptionMessages.DFM_071_ErrorLoadingDesignIndexXML))
        End If

        ' All five tables are checked before any of them is assigned.
        For Each sTable As String In New String() {"Documents", "FolderContents", "FolderTree", "Links", "Synchronizations"}
            If Not oDS.Tables.Contains(sTable) Then
                DFMex.ThrowEx(New Exception(DFM_ExceptionMessages.DFM_076_ErrorParsingDesignIndexXML))
            End If
        Next

        With ParentTablesDesignIndex
            .Documents.DataTable = TakeTable(oDS, "Documents")
            .FolderContents.DataTable = TakeTable(oDS, "FolderContents")
            .FolderTree.DataTable = TakeTable(oDS, "FolderTree")
            .Links.DataTable = TakeTable(oDS, "Links")
            .Synchronizations.DataTable = TakeTable(oDS, "Synchronizations")
            .sXMLVersion = DesignIndexXMLVersion
        End With
    End Sub

    Public Sub SaveDesignIndexXML()
        Dim oDS As New DataSet("DFMDesignIndex")
        Dim dtVersion As DataTable = oDS.Tables.Add("DesignIndex")

        dtVersion.Columns.Add("XMLVersion", GetType(String))
        dtVersion.Rows.Add(New Object() {DesignIndexXMLVersion})

        With ParentTablesDesignIndex
            ' Copies go into the save DataSet, so the live tables are never attached to it and
            ' stay usable after the save.
            oDS.Tables.Add(.Documents.DataTable.Copy())
            oDS.Tables.Add(.FolderContents.DataTable.Copy())
            oDS.Tables.Add(.FolderTree.DataTable.Copy())
            oDS.Tables.Add(.Links.DataTable.Copy())
            oDS.Tables.Add(.Synchronizations.DataTable.Copy())
        End With

        ' Creates the design space folder if it is missing, so the first save into a new path
        ' succeeds.
        Directory.CreateDirectory(DesignSpacePath)
        oDS.WriteXml(DesignIndexFile, XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>
    ''' Detaches the table from the loaded DataSet before handing it out. A DataTable still owned by
    ''' one DataSet can not be added to another, and the caller keeps only the table.
    ''' </summary>
    Private Function TakeTable(ByVal oDS As DataSet, ByVal sTable As String) As DataTable
        Dim dtTable As DataTable = oDS.Tables(sTable)
        oDS.Tables.Remove(dtTable)
        Return dtTable
    End Function

#End Region

End Class
