' Stores typed settings in one XML file under the common application data folder, keyed by four
' levels: user, application, form and setting name. Every public call loads the file afresh
' through GetSettingsFile, walks down the user, application and form elements, and creates any
' that are missing. SaveSetting then writes the value attribute and saves the whole file.
' GetSetting parses the stored text into the ByRef argument, falls back to the default when
' parsing fails, and writes the default into the file when the setting is absent. The only state
' shared between calls is the cached file path. No document is kept between calls, so each call is
' a complete load, change and save cycle.
Imports System.Xml
Public Class Settings

#Region " Settings"

    ''' <summary>
    ''' Cache for the full settings file path. It starts as Nothing and is filled on the first read
    ''' of _LANLARELSettingsFile, then reused for the life of the process.
    ''' </summary>
    Private Shared mstrSettingFileName As String = Nothing

    ''' <summary>
    ''' Builds the settings path on first use and makes sure both folder levels exist. Callers can
    ''' therefore save to it without creating directories themselves.
    ''' </summary>
    Private Shared ReadOnly Property _LANLARELSettingsFile() As String
        Get

            ' Only the first access does folder work. Later accesses return the cached string even
            ' if the folders have since been deleted.
            If mstrSettingFileName Is Nothing Then
                ' First folder level, a fixed subfolder of the machine-wide common application
                ' data folder rather than a per-user folder. All users of the machine therefore
                ' share one file, and the user id inside the XML separates their settings.
                Dim ADSPath As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Garvador Systems")
                If (Not System.IO.Directory.Exists(ADSPath)) Then
                    System.IO.Directory.CreateDirectory(ADSPath)
                End If
                ' Second folder level sits under the first. Each level is checked and created in
                ' turn, so a missing parent is made before its child.
                Dim strSettingsPath As String = System.IO.Path.Combine(ADSPath, "LANLAREL")
                If (Not System.IO.Directory.Exists(strSettingsPath)) Then
                    System.IO.Directory.CreateDirectory(strSettingsPath)
                End If
                ' The file name is fixed. Only the folders are created here. The file itself is
                ' created by GetSettingsFile when it is missing.
                mstrSettingFileName = System.IO.Path.Combine(strSettingsPath, "Settings.xml")
            End If

            ' Every Save and Load in this class goes through this value, so changing the path here
            ' moves all reads and writes together.
            Return mstrSettingFileName

        End Get
    End Property
#End Region

#Region " Save Setting"
    ''' <summary>
    ''' Writes a Single setting. It finds or creates the user, application and form elements in
    ''' order, then finds or creates the setting element, and saves the whole file. Example: ("",
    ''' "App1", "", "Width", 1.5) ends up as user id='All' / application name='App1' / form
    ''' name='All' / setting name='Width' value='1.5'. UserId, ApplicationName and FormName must not
    ''' be Nothing, because their Length is read before anything else.
    ''' </summary>
    Public Shared Sub SaveSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByVal SettingValue As Single)
        Dim CommonAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

        Dim xmlSettingsDoc As XmlDocument
        ' Fills the local document. It is either loaded from disk or freshly seeded with the
        ' default tree. Nothing in this method runs against a document that was not just read.
        GetSettingsFile(xmlSettingsDoc)

        ' Only the first three keys fall back to 'All' when empty. The seeded file already holds
        ' user 'All' / application 'All' / form 'All', so a call with all three empty finds
        ' existing elements in a new file.
        If UserId.Length = 0 Then UserId = "All"
        ' Looks only at direct user children of the root element. If a hand-edited file holds two
        ' user elements with the same id, SelectSingleNode returns the first in document order,
        ' and that one is used.
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        ' On a miss the new user element is appended at the end of the root's children. It starts
        ' empty, so the application, form and setting below it will also be created on this call.
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            ' Re-selecting right after the append finds the element just added, because it carries
            ' the matching id. xmlRoot then points at it for the next level down.
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        ' From here on, xmlRoot is the current parent and xmlNode is the candidate child at each
        ' level.
        If ApplicationName.Length = 0 Then ApplicationName = "All"
        ' Searches only inside the chosen user. The same application name under another user is a
        ' separate element with separate settings.
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            ' The query again returns the element appended on the line above, so xmlRoot moves
            ' down one level either way.
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            ' When the application already exists, the found node becomes the parent for the form
            ' lookup.
            xmlRoot = xmlNode
        End If

        ' The form level repeats the same find-or-create step, scoped to the chosen application.
        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        ' SettingName is not defaulted. An empty name is stored and matched as name='', and
        ' XPathLiteral makes names containing quotes match as plain text.
        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' Single.ToString formats with the current culture. For example, 1.5 becomes '1.5' or
            ' '1,5' depending on the decimal separator. GetSetting parses with the current culture
            ' as well, so values read back under the culture they were written in.
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
        Else
            ' For an existing setting, a fresh value attribute is built rather than editing the
            ' old one in place.
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("value")
            xmlAttrib.Value = SettingValue.ToString
            ' SetNamedItem replaces the existing attribute named 'value'. The name attribute and
            ' any other attributes on the element stay as they were.
            xmlNode.Attributes.SetNamedItem(xmlAttrib)
        End If
        ' Rewrites the whole file from the in-memory document. Saving five settings loads and
        ' saves the file five times, and the last save wins if two callers overlap.
        xmlSettingsDoc.Save(_LANLARELSettingsFile)
    End Sub

    ''' <summary>
    ''' Boolean version of the same write path.
    ''' </summary>
    Public Shared Sub SaveSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByVal SettingValue As Boolean)
        Dim CommonAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' Boolean.ToString yields 'True' or 'False'. The Boolean GetSetting reads these back
            ' with TryParse, which accepts them in any letter case.
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
        Else
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("value")
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.SetNamedItem(xmlAttrib)
        End If
        ' The save happens for both a new setting and an updated one, so the file always reflects
        ' this call's value on return.
        xmlSettingsDoc.Save(_LANLARELSettingsFile)
    End Sub

    ''' <summary>
    ''' Double version of the write path. It is identical to the Single one apart from the value
    ''' type.
    ''' </summary>
    Public Shared Sub SaveSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByVal SettingValue As Double)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' Double.ToString uses the current culture, as in the Single overload. A value such as
            ' 1E-05 is written in exponent form.
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
        Else
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("value")
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.SetNamedItem(xmlAttrib)
        End If
        ' Same full-file save as in the other overloads.
        xmlSettingsDoc.Save(_LANLARELSettingsFile)
    End Sub

    ''' <summary>
    ''' String version of the write path. The value is stored as given, without conversion.
    ''' </summary>
    Public Shared Sub SaveSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByVal SettingValue As String)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' The text is placed in an attribute. On Save, XmlDocument escapes characters such as
            ' & and < in attribute values, so any string round-trips through the file.
            xmlAttrib.Value = SettingValue
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
        Else
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("value")
            xmlAttrib.Value = SettingValue
            ' Replaces only the value attribute of the existing setting element.
            xmlNode.Attributes.SetNamedItem(xmlAttrib)
        End If
        xmlSettingsDoc.Save(_LANLARELSettingsFile)
    End Sub

    ''' <summary>
    ''' Integer version of the write path.
    ''' </summary>
    Public Shared Sub SaveSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByVal SettingValue As Integer)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"

        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' Integer.ToString under the current culture. For example, 42 becomes '42'. The
            ' Integer and Long GetSetting overloads can both parse it back.
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
        Else
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("value")
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.SetNamedItem(xmlAttrib)
        End If
        ' Whole-file save, as in the other overloads.
        xmlSettingsDoc.Save(_LANLARELSettingsFile)
    End Sub

    ''' <summary>
    ''' Long version of the write path.
    ''' </summary>
    Public Shared Sub SaveSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByVal SettingValue As Long)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' A Long written here that is above Integer range, such as 3000000000, is read back
            ' correctly only by the Long GetSetting. The Integer overload falls back to its
            ' default.
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
        Else
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("value")
            xmlAttrib.Value = SettingValue.ToString
            xmlNode.Attributes.SetNamedItem(xmlAttrib)
        End If
        ' Whole-file save, as in the other overloads.
        xmlSettingsDoc.Save(_LANLARELSettingsFile)
    End Sub

#End Region

#Region " Get Setting"
    ''' <summary>
    ''' Reads a Decimal into SettingValue. It walks and creates the elements exactly as SaveSetting
    ''' does, so a lookup can add user, application and form elements to the document. They only
    ''' reach disk through the save in the missing-setting branch. This always coincides: a newly
    ''' created parent has no children, so the setting below it is always missing too.
    ''' </summary>
    Public Shared Sub GetSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByRef SettingValue As Decimal, Optional ByVal DefaultValue As Decimal = 0)
        Dim xmlSettingsDoc As XmlDocument
        ' A fresh load on every call means a value saved by another call is seen on the next read,
        ' with no cache to refresh.
        GetSettingsFile(xmlSettingsDoc)

        ' The same 'All' fallback as the save path, so reads and writes with empty keys land on
        ' the same elements.
        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        ' The setting lookup decides between the two outcomes. Either the stored text is parsed,
        ' or the default is written and returned.
        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' The default is written through ToString, so the next read parses it back to the same
            ' value under the same culture.
            xmlAttrib.Value = DefaultValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            ' The caller receives DefaultValue directly rather than a parsed copy of the text just
            ' written.
            SettingValue = DefaultValue
            ' The only save in a read. It happens only when a new setting element was added.
            xmlSettingsDoc.Save(_LANLARELSettingsFile)
        Else
            ' The stored text is read as it stands. This is the value SaveSetting wrote, or a
            ' default written by an earlier read.
            Dim strSettingValue As String = xmlNode.Attributes.GetNamedItem("value").Value
            Try
                ' Decimal.Parse uses NumberStyles.Number, which does not allow an exponent. Text
                ' such as '1E-05', written by the Single or Double save, therefore throws, and
                ' DefaultValue is returned.
                SettingValue = Decimal.Parse(strSettingValue)
            Catch : SettingValue = DefaultValue
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Double version of the read path. It differs from the Decimal one only in the parse call.
    ''' </summary>
    Public Shared Sub GetSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByRef SettingValue As Double, Optional ByVal DefaultValue As Double = 0)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' An absent setting gets the default written in the current culture's number format.
            xmlAttrib.Value = DefaultValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            SettingValue = DefaultValue
            ' Saved only in the branch that added the setting.
            xmlSettingsDoc.Save(_LANLARELSettingsFile)
        Else
            Dim strSettingValue As String = xmlNode.Attributes.GetNamedItem("value").Value
            Try
                ' Double.Parse accepts decimal and exponent forms. For example, '1.5' gives 1.5.
                ' Text it cannot parse, such as 'abc', throws, and the Catch returns DefaultValue
                ' instead. The file keeps the bad text.
                SettingValue = Double.Parse(strSettingValue)
            Catch : SettingValue = DefaultValue
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Single version of the read path.
    ''' </summary>
    Public Shared Sub GetSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByRef SettingValue As Single, Optional ByVal DefaultValue As Single = 0)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' The default is stored as Single text, the same form the Single SaveSetting writes.
            xmlAttrib.Value = DefaultValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            SettingValue = DefaultValue
            ' Saved only when the setting was missing.
            xmlSettingsDoc.Save(_LANLARELSettingsFile)
        Else
            Dim strSettingValue As String = xmlNode.Attributes.GetNamedItem("value").Value
            Try
                ' Single.Parse, with the same fallback. A number beyond Single range throws on
                ' older frameworks and parses as infinity on newer ones, so which one happens
                ' depends on the runtime.
                SettingValue = Single.Parse(strSettingValue)
            Catch : SettingValue = DefaultValue
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Long version of the read path.
    ''' </summary>
    Public Shared Sub GetSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByRef SettingValue As Long, Optional ByVal DefaultValue As Long = 0)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' The default is stored as whole-number text.
            xmlAttrib.Value = DefaultValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            SettingValue = DefaultValue
            ' Saved only when the setting was missing.
            xmlSettingsDoc.Save(_LANLARELSettingsFile)
        Else
            Dim strSettingValue As String = xmlNode.Attributes.GetNamedItem("value").Value
            Try
                ' Long.Parse accepts only whole numbers. '1.5' throws FormatException and the
                ' caller gets DefaultValue, even though the Single and Double saves can write such
                ' text.
                SettingValue = Long.Parse(strSettingValue)
            Catch : SettingValue = DefaultValue
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Integer version of the read path.
    ''' </summary>
    Public Shared Sub GetSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByRef SettingValue As Integer, Optional ByVal DefaultValue As Integer = 0)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' The default is stored as whole-number text.
            xmlAttrib.Value = DefaultValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            SettingValue = DefaultValue
            ' Saved only when the setting was missing.
            xmlSettingsDoc.Save(_LANLARELSettingsFile)
        Else
            Dim strSettingValue As String = xmlNode.Attributes.GetNamedItem("value").Value
            Try
                ' Integer.Parse rejects text outside Integer range. For example, '3000000000'
                ' throws OverflowException, which the Catch turns into DefaultValue.
                SettingValue = Integer.Parse(strSettingValue)
            Catch : SettingValue = DefaultValue
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Boolean version of the read path. It uses TryParse instead of a Try block.
    ''' </summary>
    Public Shared Sub GetSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByRef SettingValue As Boolean, Optional ByVal DefaultValue As Boolean = False)
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' Stores 'True' or 'False', the same text the Boolean SaveSetting writes.
            xmlAttrib.Value = DefaultValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            SettingValue = DefaultValue
            ' Saved only when the setting was missing.
            xmlSettingsDoc.Save(_LANLARELSettingsFile)
        Else
            ' The raw text is passed straight to TryParse on the next line.
            Dim strSettingValue As String = xmlNode.Attributes.GetNamedItem("value").Value
            ' TryParse sets SettingValue to False when it fails, so the explicit assignment
            ' afterwards is what makes a bad value such as 'yes' give DefaultValue.
            If Not Boolean.TryParse(strSettingValue, SettingValue) Then
                SettingValue = DefaultValue
            End If
        End If
    End Sub

    Public Shared Sub GetSetting(ByRef UserId As String, ByVal DefaultValue As String)

    End Sub
    ''' <summary>
    ''' String version of the read path. The stored text is returned without any parsing.
    ''' </summary>
    Public Shared Sub GetSetting(ByVal UserId As String, ByVal ApplicationName As String, ByVal FormName As String, ByVal SettingName As String, ByRef SettingValue As String, Optional ByVal DefaultValue As String = "")
        Dim xmlSettingsDoc As XmlDocument
        GetSettingsFile(xmlSettingsDoc)

        If UserId.Length = 0 Then UserId = "All"
        Dim xmlRoot As XmlNode = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        If xmlRoot Is Nothing Then
            Dim xmlUser As XmlNode = xmlSettingsDoc.CreateElement("user")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("id")
            xmlAttrib.Value = UserId
            xmlUser.Attributes.Append(xmlAttrib)
            xmlSettingsDoc.DocumentElement.AppendChild(xmlUser)
            xmlRoot = xmlSettingsDoc.DocumentElement.SelectSingleNode("user[@id=" & XPathLiteral(UserId) & "]")
        End If

        If ApplicationName.Length = 0 Then ApplicationName = "All"
        Dim xmlNode As XmlNode = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("application")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = ApplicationName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("application[@name=" & XPathLiteral(ApplicationName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        If FormName.Length = 0 Then FormName = "All"
        xmlNode = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("form")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = FormName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            xmlRoot = xmlRoot.SelectSingleNode("form[@name=" & XPathLiteral(FormName) & "]")
        Else
            xmlRoot = xmlNode
        End If

        xmlNode = xmlRoot.SelectSingleNode("setting[@name=" & XPathLiteral(SettingName) & "]")
        If xmlNode Is Nothing Then
            xmlNode = xmlSettingsDoc.CreateElement("setting")
            Dim xmlAttrib As XmlAttribute = xmlSettingsDoc.CreateAttribute("name")
            xmlAttrib.Value = SettingName
            xmlNode.Attributes.Append(xmlAttrib)
            xmlAttrib = xmlSettingsDoc.CreateAttribute("value")
            ' The default is written as given. With the optional default, an absent setting is
            ' stored as an empty value attribute.
            xmlAttrib.Value = DefaultValue.ToString
            xmlNode.Attributes.Append(xmlAttrib)
            xmlRoot.AppendChild(xmlNode)
            SettingValue = DefaultValue
            ' Saved only when the setting was missing. Afterwards the setting exists, so later
            ' reads take the Else branch.
            xmlSettingsDoc.Save(_LANLARELSettingsFile)
        Else
            ' Returns whatever the attribute holds, including an empty string. The default is
            ' never applied to an existing setting.
            SettingValue = xmlNode.Attributes.GetNamedItem("value").Value
        End If

    End Sub

#End Region

#Region " Private funcions"

    ''' <summary>
    ''' Returns the value as an XPath string literal, quoted so that any apostrophe or double quote
    ''' it holds is matched as text.
    ''' </summary>
    Private Shared Function XPathLiteral(ByVal Value As String) As String
        ' Apostrophes are the only character that forces a different quoting. Example: 'Form1'
        ' becomes 'Form1' in single quotes, and an empty or Nothing value becomes ''.
        If String.IsNullOrEmpty(Value) OrElse Value.IndexOf("'"c) < 0 Then Return "'" & Value & "'"
        ' A value with an apostrophe but no double quote is wrapped in double quotes. Example:
        ' O'Neil becomes "O'Neil".
        If Value.IndexOf(""""c) < 0 Then Return """" & Value & """"
        ' A value with both quote kinds is split at each apostrophe and rejoined with concat.
        ' Example: a'b"c becomes concat('a',"'",'b"c'), which evaluates back to the original text.
        Return "concat('" & Value.Replace("'", "',""'"",'") & "')"
    End Function

    ''' <summary>
    ''' Hands back a loaded document with the LANLARELApplicationSettings root. The document is
    ''' created inside this method and returned through the ByRef parameter. A missing file is
    ''' created, and an existing file that cannot be loaded is left as it is and the error is passed on.
    ''' </summary>
    Private Shared Sub GetSettingsFile(ByRef xmlSettingsDoc As XmlDocument)
        ' The document is created before anything that can fail, so the Catch can always seed it
        ' again.
        Try
            xmlSettingsDoc = New XmlDocument
            ' With no resolver, loading does not fetch external resources, such as a DTD, that the
            ' file refers to.
            xmlSettingsDoc.XmlResolver = Nothing
            ' The settings path property is read here for the first time in most calls, so the
            ' folders are created before this existence check.
            If System.IO.File.Exists(_LANLARELSettingsFile) Then
                xmlSettingsDoc.Load(_LANLARELSettingsFile)
            Else
                ' A new file gets the default user, application and form tree whose keys are all
                ' 'All'. Calls with empty keys then find existing elements.
                xmlSettingsDoc.LoadXml("<LANLARELApplicationSettings><user id='All'><application name='All'><form name='All'></form></application></user></LANLARELApplicationSettings>")
                ' The seeded file is written at once, so the next call loads it instead of seeding
                ' again.
                xmlSettingsDoc.Save(_LANLARELSettingsFile)
            End If
        Catch ex As Exception
            ' Any failure while loading, such as malformed XML or an unreadable file, lands here.
            ' An existing file is then left untouched and the exception reaches the caller. If the
            ' earlier Save is what failed, this Save is not guarded, and its exception reaches the
            ' caller.
            If System.IO.File.Exists(_LANLARELSettingsFile) Then Throw
            ' Reaching this line means the file is absent, so the document is seeded again from
            ' the same default text before the retried save.
            xmlSettingsDoc.LoadXml("<LANLARELApplicationSettings><user id='All'><application name='All'><form name='All'></form></application></user></LANLARELApplicationSettings>")
            xmlSettingsDoc.Save(_LANLARELSettingsFile)
        End Try
    End Sub

#End Region


End Class
