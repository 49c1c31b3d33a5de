' Holds one request-for-information record in memory and converts it to and from four forms: a
' flat attribute list keyed by SYS_ATTR IDs, an XML file written through a DataSet, an HTML page,
' and a single-page TIFF image built through ConvertToG4Tiff and SaveG4Tiff. Plain properties sit
' over private text and Boolean fields. Alongside them are a ParentInfo object and a public Links
' list of LANLAREL_LinkInfoRFI entries that add FolderID and BaseImage. LoadRFIXML clears the
' object with ClearAll and refills it from tables shaped like the ones SaveRFIXML builds through
' SetRFISchemaXSD. Both renderers read project details from a product's attributes and document
' details from each link's "||"-separated ExtendedInformation.
Imports DFMcore


''' <summary>
''' Instances can be reused. ClearAll puts every field except m_DFM back to its constructed state,
''' and LoadRFIXML calls it first. One object can therefore load several files in turn and keep the
''' converter assigned through DFM.
''' </summary>
Public Class RequestForInformation

    ''' <summary>
    ''' Link entry that adds two values to the base link type, FolderID and BaseImage. SaveRFIXML
    ''' stores them as the FolderID and BaseImage columns of the Links table and LoadRFIXML reads
    ''' them back. GetBooleanFieldFromRow turns a missing or null BaseImage into False.
    ''' </summary>
    Public Class LANLAREL_LinkInfoRFI
        Inherits PelnoRa.DORVODOR_LANLAREL_LinkInfo

        ''' <summary>
        ''' Starts as Nothing, not an empty string, because no constructor here sets it. SaveRFIXML
        ''' copies it into the row as it stands.
        ''' </summary>
        Private sFolderID As String
        Private bBaseImage As Boolean

        Public Property FolderID() As String
            Get
                Return sFolderID
            End Get
            Set(ByVal Value As String)
                sFolderID = Value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False. It is persisted in a Boolean column and is not drawn by either the
        ''' HTML or the TIFF writer.
        ''' </summary>
        Public Property BaseImage() As Boolean
            Get
                Return bBaseImage
            End Get
            Set(ByVal Value As Boolean)
                bBaseImage = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A typed view over the base link list's InnerList. Items added here must be LANLAREL_LinkInfoRFI,
    ''' because Row and Item cast each element to that type.
    ''' </summary>
    Public Class LANLAREL_LinkListRFI
        Inherits PelnoRa.DORVODOR_LANLAREL_LinkList

        ''' <summary>
        ''' Appends without checking IDs, so two entries with the same ID can both be present, and
        ''' Item then returns whichever was added first. The parameter type means items added here
        ''' always survive the casts in Row and Item.
        ''' </summary>
        Public Sub Add(ByVal oRow As LANLAREL_LinkInfoRFI)

            MyBase.InnerList.Add(oRow)

        End Sub

        ''' <summary>
        ''' Matching is left to the inner list's own Remove and is not done by comparing ID strings
        ''' here. A different object that carries the same ID is not the one targeted.
        ''' </summary>
        Public Sub Remove(ByVal oRow As LANLAREL_LinkInfoRFI)

            MyBase.InnerList.Remove(oRow)

        End Sub

        ''' <summary>
        ''' Default, 1-based indexer. The index is shifted down by one before it reaches the 0-based
        ''' inner list, so Row(1) is the first entry and Row(Count) the last. SaveRFIXML loops from
        ''' 1 to Links.Count for this reason, and Row(0) asks the inner list for position -1.
        ''' </summary>
        Default Public ReadOnly Property Row(ByVal iIndex As Integer) As LANLAREL_LinkInfoRFI
            Get
                Return CType(MyBase.InnerList.Item(iIndex - 1), LANLAREL_LinkInfoRFI)
            End Get
        End Property

        ''' <summary>
        ''' Finds an entry by ID, comparing case-insensitively by upper-casing both sides. A search
        ''' for "abc12" therefore matches an entry whose ID is "ABC12". The scan returns at the
        ''' first match in list order.
        ''' </summary>
        Public ReadOnly Property Item(ByVal sLinkID As String) As LANLAREL_LinkInfoRFI
            Get
                Dim lRow As LANLAREL_LinkInfoRFI
                Dim Element As Object

                For Each Element In MyBase.InnerList
                    lRow = CType(Element, LANLAREL_LinkInfoRFI)
                    If lRow.ID.ToUpper() = sLinkID.ToUpper() Then
                        Return lRow
                    End If
                Next

                ' A miss returns a new, empty entry instead of Nothing, and that entry is not
                ' added to the list. Callers must check the returned ID rather than test the
                ' result for Nothing.
                Return New LANLAREL_LinkInfoRFI

            End Get
        End Property

    End Class

    ''' <summary>
    ''' Every record field is kept as text, dates included, and none is parsed or validated in this
    ''' class. The constructor and ClearAll set each one to an empty string, which the Trim calls in
    ''' RFItoAttributes depend on.
    ''' </summary>
    Private sItemGUID, sNumber, sSubject, sDateCreated, sDateRequired, sDateResponded, sImportance, sDiscipline, sCategory, sAuthorEntityID, sAuthorCompany, sAuthorDisplayName, _
    sAuthorRFINumber, sAnswerEntityID, sAnswerCompany, sAnswerDisplayName, sCoRespondent, _
    sQuestion, sSuggestion, sAnswer, sComments, sSketches, sSpecSection, sPrologEditDateUTC As String
    ''' <summary>
    ''' Written to the attribute list as "-1" or "0" and read back by comparing CInt of the stored
    ''' value with -1. Any other number reads as False.
    ''' </summary>
    Private bIsOfficial, bIsClosed As Boolean
    ''' <summary>
    ''' Location metadata for the record. It travels only through the XML file, one column per
    ''' member, and ClearAll replaces it with a new empty object.
    ''' </summary>
    Private oParentInfo As PelnoRa.DORVODOR_ParentInfo
    ''' <summary>
    ''' Converter that SaveRFITiff uses for the TIFF conversion and for its error logging. ClearAll
    ''' does not touch it, so once it is set it survives reloads through LoadRFIXML.
    ''' </summary>
    Private m_DFM As DFM_Loose

    ''' <summary>
    ''' A public field rather than a property, so callers can read and replace it directly. ClearAll
    ''' assigns a new list, so a reference taken earlier still points at the old list and its
    ''' entries.
    ''' </summary>
    Public Links As New LANLAREL_LinkListRFI

    ''' <summary>
    ''' Sets every field empty and ParentInfo to a fresh object. Links already exists through its
    ''' field initializer, and m_DFM stays Nothing until the DFM property is set.
    ''' </summary>
    Public Sub New()

        sItemGUID = ""
        sNumber = ""
        sSubject = ""
        bIsOfficial = False
        bIsClosed = False
        sDateCreated = ""
        sDateRequired = ""
        sDateResponded = ""
        sImportance = ""
        sDiscipline = ""
        sCategory = ""
        sAuthorEntityID = ""
        sAuthorCompany = ""
        sAuthorDisplayName = ""
        sAuthorRFINumber = ""
        sAnswerEntityID = ""
        sAnswerCompany = ""
        sAnswerDisplayName = ""
        sCoRespondent = ""
        sQuestion = ""
        sSuggestion = ""
        sAnswer = ""
        sComments = ""
        sSketches = ""
        sSpecSection = ""
        sPrologEditDateUTC = ""
        oParentInfo = New PelnoRa.DORVODOR_ParentInfo

    End Sub

    ''' <summary>
    ''' Must be set before SaveRFITiff runs. If it is Nothing, the conversion call throws and the
    ''' logging call in the Catch goes through the same member. No image is written, and the caller
    ''' gets no exception.
    ''' </summary>
    Public Property DFM() As DFM_Loose
        Get
            Return m_DFM
        End Get
        Set(ByVal value As DFM_Loose)
            m_DFM = value
        End Set
    End Property

    ''' <summary>
    ''' While no ID is stored, each read returns whatever DFM_Core.Functions.GetGUID gives, without
    ''' saving it in sItemGUID, so the field stays empty. SaveRFIXML makes its own call in the same
    ''' case. The value it writes becomes the stored ID only when that file is loaded again.
    ''' </summary>
    Public ReadOnly Property ItemGUID() As String
        Get
            If sItemGUID = "" Then
                Return DFM_Core.Functions.GetGUID
            Else
                Return sItemGUID
            End If
        End Get
    End Property

    ''' <summary>
    ''' ItemGUID has no setter, so this Friend member and LoadRFIXML are the only ways to set the
    ''' ID. Passing an empty string returns the object to the no-ID state described on ItemGUID.
    ''' </summary>
    Friend WriteOnly Property _ItemGUID() As String
        Set(ByVal Value As String)
            sItemGUID = Value
        End Set
    End Property

    ''' <summary>
    ''' Number also fills the HTML page title and the "RFI #" header of both rendered forms. It
    ''' reaches the attribute list only when it holds more than whitespace.
    ''' </summary>
    Public Property Number() As String
        Get
            Return sNumber
        End Get
        Set(ByVal Value As String)
            sNumber = Value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return sSubject
        End Get
        Set(ByVal Value As String)
            sSubject = Value
        End Set
    End Property

    ''' <summary>
    ''' Not shown on the HTML page or the TIFF image. It travels only through the attribute list and
    ''' the XML file, where SetRFISchemaXSD gives it a Boolean column.
    ''' </summary>
    Public Property IsOfficial() As Boolean
        Get
            Return bIsOfficial
        End Get
        Set(ByVal Value As Boolean)
            bIsOfficial = Value
        End Set
    End Property

    Public Property IsClosed() As Boolean
        Get
            Return bIsClosed
        End Get
        Set(ByVal Value As Boolean)
            bIsClosed = Value
        End Set
    End Property

    ''' <summary>
    ''' Free text. SaveRFITiff trims it before drawing, SaveRFIHTML prints it as stored, and neither
    ''' checks its format.
    ''' </summary>
    Public Property DateCreated() As String
        Get
            Return sDateCreated
        End Get
        Set(ByVal Value As String)
            sDateCreated = Value
        End Set
    End Property

    Public Property DateRequired() As String
        Get
            Return sDateRequired
        End Get
        Set(ByVal Value As String)
            sDateRequired = Value
        End Set
    End Property

    Public Property DateResponded() As String
        Get
            Return sDateResponded
        End Get
        Set(ByVal Value As String)
            sDateResponded = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored in the attribute list and the XML file but printed by neither SaveRFIHTML nor
    ''' SaveRFITiff. The same holds for both entity IDs, Comments, Sketches and SpecSection.
    ''' </summary>
    Public Property Importance() As String
        Get
            Return sImportance
        End Get
        Set(ByVal Value As String)
            sImportance = Value
        End Set
    End Property

    Public Property Discipline() As String
        Get
            Return sDiscipline
        End Get
        Set(ByVal Value As String)
            sDiscipline = Value
        End Set
    End Property

    Public Property Category() As String
        Get
            Return sCategory
        End Get
        Set(ByVal Value As String)
            sCategory = Value
        End Set
    End Property

    Public Property AuthorEntityID() As String
        Get
            Return sAuthorEntityID
        End Get
        Set(ByVal Value As String)
            sAuthorEntityID = Value
        End Set
    End Property

    Public Property AuthorCompany() As String
        Get
            Return sAuthorCompany
        End Get
        Set(ByVal Value As String)
            sAuthorCompany = Value
        End Set
    End Property

    Public Property AuthorDisplayName() As String
        Get
            Return sAuthorDisplayName
        End Get
        Set(ByVal Value As String)
            sAuthorDisplayName = Value
        End Set
    End Property

    Public Property AuthorRFINumber() As String
        Get
            Return sAuthorRFINumber
        End Get
        Set(ByVal Value As String)
            sAuthorRFINumber = Value
        End Set
    End Property

    Public Property AnswerEntityID() As String
        Get
            Return sAnswerEntityID
        End Get
        Set(ByVal Value As String)
            sAnswerEntityID = Value
        End Set
    End Property

    Public Property AnswerCompany() As String
        Get
            Return sAnswerCompany
        End Get
        Set(ByVal Value As String)
            sAnswerCompany = Value
        End Set
    End Property

    Public Property AnswerDisplayName() As String
        Get
            Return sAnswerDisplayName
        End Get
        Set(ByVal Value As String)
            sAnswerDisplayName = Value
        End Set
    End Property

    Public Property CoRespondent() As String
        Get
            Return sCoRespondent
        End Get
        Set(ByVal Value As String)
            sCoRespondent = Value
        End Set
    End Property

    Public Property Question() As String
        Get
            Return sQuestion
        End Get
        Set(ByVal Value As String)
            sQuestion = Value
        End Set
    End Property

    Public Property Suggestion() As String
        Get
            Return sSuggestion
        End Get
        Set(ByVal Value As String)
            sSuggestion = Value
        End Set
    End Property

    Public Property Answer() As String
        Get
            Return sAnswer
        End Get
        Set(ByVal Value As String)
            sAnswer = Value
        End Set
    End Property

    Public Property Comments() As String
        Get
            Return sComments
        End Get
        Set(ByVal Value As String)
            sComments = Value
        End Set
    End Property

    Public Property Sketches() As String
        Get
            Return sSketches
        End Get
        Set(ByVal Value As String)
            sSketches = Value
        End Set
    End Property

    Public Property SpecSection() As String
        Get
            Return sSpecSection
        End Get
        Set(ByVal Value As String)
            sSpecSection = Value
        End Set
    End Property

    ''' <summary>
    ''' Persisted in the XML file under the column name LastModified rather than its own name. It is
    ''' sent to the attribute list only when it is not blank.
    ''' </summary>
    Public Property PrologEditDateUTC() As String
        Get
            Return sPrologEditDateUTC
        End Get
        Set(ByVal Value As String)
            sPrologEditDateUTC = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts Nothing, but SaveRFIXML reads members from this object directly, so it
    ''' needs a real object. LoadRFIXML gets a fresh one from ClearAll before filling it.
    ''' </summary>
    Public Property ParentInfo() As PelnoRa.DORVODOR_ParentInfo
        Get
            Return oParentInfo
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_ParentInfo)
            oParentInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Resets the record for reuse. Text fields become empty strings and both flags False.
    ''' ParentInfo and Links are replaced by new empty objects instead of being emptied in place, so
    ''' anything still holding the old ones keeps its contents. m_DFM is kept as it is.
    ''' </summary>
    Public Sub ClearAll()

        sItemGUID = ""
        sNumber = ""
        sSubject = ""
        bIsOfficial = False
        bIsClosed = False
        sDateCreated = ""
        sDateRequired = ""
        sDateResponded = ""
        sImportance = ""
        sDiscipline = ""
        sCategory = ""
        sAuthorEntityID = ""
        sAuthorCompany = ""
        sAuthorDisplayName = ""
        sAuthorRFINumber = ""
        sAnswerEntityID = ""
        sAnswerCompany = ""
        sAnswerDisplayName = ""
        sCoRespondent = ""
        sQuestion = ""
        sSuggestion = ""
        sAnswer = ""
        sComments = ""
        sSketches = ""
        sSpecSection = ""
        sPrologEditDateUTC = ""
        oParentInfo = Nothing
        oParentInfo = New PelnoRa.DORVODOR_ParentInfo
        Links = Nothing
        Links = New LANLAREL_LinkListRFI

    End Sub

    ''' <summary>
    ''' Flattens the record into the caller's attribute list, emptying the list first with ClearAll.
    ''' Each text field becomes one row with a fixed SYS_ATTR key and the untrimmed text as Value,
    ''' but only when the trimmed text is not empty. A Subject of "   " adds no row, while " Pump "
    ''' is stored with its spaces. The keys must match the ones AttributesToRFI reads.
    ''' </summary>
    Public Sub RFItoAttributes(ByRef oAttributes As PelnoRa.DORVODOR_Manifest_Attributes)

        oAttributes.ClearAll()
        Dim oAttribute As PelnoRa.DORVODOR_Manifest_Attributes_Row

        ' Trim is called on each text property, so none may be Nothing. The constructor and
        ' ClearAll ensure this unless a caller passes Nothing to a setter.
        If Number.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR185"
            oAttribute.Value = Number
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Subject.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR197"
            oAttribute.Value = Subject
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        ' Unlike the text fields, the two flags are always written, as -1 for True and 0 for
        ' False. AttributesToRFI tests for exactly -1, so IsOfficial = True goes out as "-1" and
        ' comes back as True.
        oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
        oAttribute.ID = "SYS_ATTR200"
        If IsOfficial = True Then
            oAttribute.Value = "-1"
        Else
            oAttribute.Value = "0"
        End If
        oAttributes.Add(oAttribute)
        oAttribute = Nothing

        oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
        oAttribute.ID = "SYS_ATTR182"
        If IsClosed = True Then
            oAttribute.Value = "-1"
        Else
            oAttribute.Value = "0"
        End If
        oAttributes.Add(oAttribute)
        oAttribute = Nothing

        If DateCreated.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR181"
            oAttribute.Value = DateCreated
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If DateRequired.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR176"
            oAttribute.Value = DateRequired
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If DateResponded.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR196"
            oAttribute.Value = DateResponded
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Importance.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR187"
            oAttribute.Value = Importance
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Discipline.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR190"
            oAttribute.Value = Discipline
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Category.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR189"
            oAttribute.Value = Category
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If AuthorEntityID.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR193"
            oAttribute.Value = AuthorEntityID
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If AuthorCompany.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR180"
            oAttribute.Value = AuthorCompany
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If AuthorDisplayName.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR184"
            oAttribute.Value = AuthorDisplayName
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If AuthorRFINumber.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR179"
            oAttribute.Value = AuthorRFINumber
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If AnswerEntityID.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR177"
            oAttribute.Value = AnswerEntityID
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If AnswerCompany.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR186"
            oAttribute.Value = AnswerCompany
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If AnswerDisplayName.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR192"
            oAttribute.Value = AnswerDisplayName
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If CoRespondent.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR178"
            oAttribute.Value = CoRespondent
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Question.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR188"
            oAttribute.Value = Question
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Suggestion.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR198"
            oAttribute.Value = Suggestion
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Answer.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR195"
            oAttribute.Value = Answer
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Comments.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR191"
            oAttribute.Value = Comments
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If Sketches.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR199"
            oAttribute.Value = Sketches
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If SpecSection.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR194"
            oAttribute.Value = SpecSection
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

        If PrologEditDateUTC.Trim <> "" Then
            oAttribute = New PelnoRa.DORVODOR_Manifest_Attributes_Row
            oAttribute.ID = "SYS_ATTR183"
            oAttribute.Value = PrologEditDateUTC
            oAttributes.Add(oAttribute)
            oAttribute = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Fills the record from an attribute list, using the same SYS_ATTR keys that RFItoAttributes
    ''' writes and overwriting each mapped property. Members not mapped here, such as ItemGUID,
    ''' ParentInfo and Links, keep their current values. Call ClearAll first when a clean record is
    ''' needed.
    ''' </summary>
    Public Sub AttributesToRFI(ByVal oAttributes As PelnoRa.DORVODOR_LANLAREL_AttributeList)

        Number = oAttributes.Item("SYS_ATTR185").Value
        Subject = oAttributes.Item("SYS_ATTR197").Value
        ' CInt converts the stored text before the comparison, so the value must be numeric text
        ' such as "-1" or "0". "-1" sets the flag and any other number clears it.
        If CInt(oAttributes.Item("SYS_ATTR200").Value) = -1 Then
            IsOfficial = True
        Else
            IsOfficial = False
        End If
        If CInt(oAttributes.Item("SYS_ATTR182").Value) = -1 Then
            IsClosed = True
        Else
            IsClosed = False
        End If
        ' Text values are copied exactly as the list returns them, with no trimming or blank
        ' check. A blank value here replaces whatever the property held before.
        DateCreated = oAttributes.Item("SYS_ATTR181").Value
        DateRequired = oAttributes.Item("SYS_ATTR176").Value
        DateResponded = oAttributes.Item("SYS_ATTR196").Value
        Importance = oAttributes.Item("SYS_ATTR187").Value
        Discipline = oAttributes.Item("SYS_ATTR190").Value
        Category = oAttributes.Item("SYS_ATTR189").Value
        AuthorEntityID = oAttributes.Item("SYS_ATTR193").Value
        AuthorCompany = oAttributes.Item("SYS_ATTR180").Value
        AuthorDisplayName = oAttributes.Item("SYS_ATTR184").Value
        AuthorRFINumber = oAttributes.Item("SYS_ATTR179").Value
        AnswerEntityID = oAttributes.Item("SYS_ATTR177").Value
        AnswerCompany = oAttributes.Item("SYS_ATTR186").Value
        AnswerDisplayName = oAttributes.Item("SYS_ATTR192").Value
        CoRespondent = oAttributes.Item("SYS_ATTR178").Value
        Question = oAttributes.Item("SYS_ATTR188").Value
        Suggestion = oAttributes.Item("SYS_ATTR198").Value
        Answer = oAttributes.Item("SYS_ATTR195").Value
        Comments = oAttributes.Item("SYS_ATTR191").Value
        Sketches = oAttributes.Item("SYS_ATTR199").Value
        SpecSection = oAttributes.Item("SYS_ATTR194").Value

    End Sub

    ''' <summary>
    ''' Writes the record to sRFIPath as a single HTML 4.01 page, replacing any existing file. It
    ''' collects six project values from the product's attributes. It then appends the project,
    ''' contacts, details, question, suggestion, answer and documents sections to one StringBuilder.
    ''' Finally it turns backticks into quotes and writes the whole text in one call.
    ''' </summary>
    Public Sub SaveRFIHTML(ByVal sRFIPath As String, ByVal oProduct As PelnoRa.DORVODOR_LANLAREL_Product)

        Dim sbTemp As New System.Text.StringBuilder
        Dim sLines() As String
        Dim sContent As String = ""

        Dim oAttribute As PelnoRa.DORVODOR_LANLAREL_Attribute_2
        Dim oLinkInfo As PelnoRa.DORVODOR_LANLAREL_LinkInfo
        Dim sProjectName As String = ""
        Dim sAddress As String = ""
        Dim sProjectNumber As String = ""
        Dim sTel As String = ""
        Dim sFax As String = ""
        Dim sCompany As String = ""

        ' When several attributes pass the same test, the last one in the product's order wins,
        ' because each match overwrites the variable. Project name and number are found by fixed
        ' IDs; address, telephone, fax and company are found by DisplayName or Description.
        For Each oAttribute In oProduct.Attributes

            If oAttribute.ID = "SYS_ATTR3" Then

                sProjectName = oAttribute.Value

            End If

            If oAttribute.ID = "SYS_ATTR4" Then

                sProjectNumber = oAttribute.Value

            End If

            ' ToUpper makes the match case-insensitive, so a Description of "Address" or a
            ' DisplayName of "address" both match. VB's Or evaluates both sides, so every
            ' attribute needs a non-Nothing DisplayName and Description.
            If oAttribute.DisplayName.ToUpper() = "ADDRESS" Or oAttribute.Description.ToUpper() = "ADDRESS" Then

                sAddress = oAttribute.Value

            End If

            If oAttribute.DisplayName.ToUpper() = "JOBTEL" Or oAttribute.Description.ToUpper() = "JOBTEL" Then

                sTel = oAttribute.Value

            End If

            If oAttribute.DisplayName.ToUpper() = "JOBFAX" Or oAttribute.Description.ToUpper() = "JOBFAX" Then

                sFax = oAttribute.Value

            End If

            If oAttribute.DisplayName.ToUpper() = "COMPANYNAME" Or oAttribute.Description.ToUpper() = "COMPANYNAME" Then

                sCompany = oAttribute.Value

            End If

        Next

        ' Markup attribute values use backticks here; they become double quotes in the pass after
        ' the page is built.
        sbTemp = sbTemp.Append("<!DOCTYPE HTML PUBLIC `-//W3C//DTD HTML 4.01 Transitional//EN` `http://www.w3.org/TR/html4/loose.dtd`>" & vbCrLf)
        sbTemp = sbTemp.Append("<html>" & vbCrLf)
        sbTemp = sbTemp.Append("<head>" & vbCrLf)
        ' Every record or project value goes through EncodeHtmlText before it is appended. That
        ' keeps markup characters in user text from changing the page structure and keeps its
        ' backticks out of the quote-replacement pass.
        sbTemp = sbTemp.Append("<title>LANLAREL Request for Information " & EncodeHtmlText(Number) & "</title>" & vbCrLf)
        sbTemp = sbTemp.Append("<meta http-equiv=`Content-Type` content=`text/html; charset=utf-8`>" & vbCrLf)
        sbTemp = sbTemp.Append("<style type=`text/css`>" & vbCrLf)
        sbTemp = sbTemp.Append(".bodyText {" & vbCrLf)
        sbTemp = sbTemp.Append("	font-family: Arial, Helvetica, sans-serif;" & vbCrLf)
        sbTemp = sbTemp.Append("	font-size: small;" & vbCrLf)
        sbTemp = sbTemp.Append("	color: #000000;" & vbCrLf)
        sbTemp = sbTemp.Append("	padding-left: 5px;" & vbCrLf)
        sbTemp = sbTemp.Append("}" & vbCrLf)
        sbTemp = sbTemp.Append(".projectText {" & vbCrLf)
        sbTemp = sbTemp.Append("	font-family: Arial, Helvetica, sans-serif;" & vbCrLf)
        sbTemp = sbTemp.Append("	font-size: small;" & vbCrLf)
        sbTemp = sbTemp.Append("	color: #443C31;" & vbCrLf)
        sbTemp = sbTemp.Append("	padding-left: 5px;" & vbCrLf)
        sbTemp = sbTemp.Append("}" & vbCrLf)
        sbTemp = sbTemp.Append(".projectTextBold {" & vbCrLf)
        sbTemp = sbTemp.Append("	font-family: Arial, Helvetica, sans-serif;" & vbCrLf)
        sbTemp = sbTemp.Append("	font-size: small;" & vbCrLf)
        sbTemp = sbTemp.Append("	color: #740C0B;;" & vbCrLf)
        sbTemp = sbTemp.Append("	padding-left: 5px;" & vbCrLf)
        sbTemp = sbTemp.Append("}" & vbCrLf)
        sbTemp = sbTemp.Append(".projInfoHeader {" & vbCrLf)
        sbTemp = sbTemp.Append("	font-family: Arial, Helvetica, sans-serif;" & vbCrLf)
        sbTemp = sbTemp.Append("	font-size: medium;" & vbCrLf)
        sbTemp = sbTemp.Append("	font-weight: bold;" & vbCrLf)
        sbTemp = sbTemp.Append("	color: #000000;" & vbCrLf)
        sbTemp = sbTemp.Append("	padding-left: 5px;" & vbCrLf)
        sbTemp = sbTemp.Append("	text-transform: none;" & vbCrLf)
        sbTemp = sbTemp.Append("}" & vbCrLf)
        sbTemp = sbTemp.Append(".projInfoHeaderRFI {" & vbCrLf)
        sbTemp = sbTemp.Append("	font-family: Arial, Helvetica, sans-serif;" & vbCrLf)
        sbTemp = sbTemp.Append("	font-size: medium;" & vbCrLf)
        sbTemp = sbTemp.Append("	font-weight: bold;" & vbCrLf)
        sbTemp = sbTemp.Append("	color: #FFFFFF;" & vbCrLf)
        sbTemp = sbTemp.Append("	padding-left: 5px;" & vbCrLf)
        sbTemp = sbTemp.Append("	text-transform: none;" & vbCrLf)
        sbTemp = sbTemp.Append("}" & vbCrLf)
        sbTemp = sbTemp.Append(".viewBackground {" & vbCrLf)
        sbTemp = sbTemp.Append("	background-color: #FFFFCC;" & vbCrLf)
        sbTemp = sbTemp.Append("}" & vbCrLf)
        sbTemp = sbTemp.Append("body {" & vbCrLf)
        sbTemp = sbTemp.Append("	background-image: url();" & vbCrLf)
        sbTemp = sbTemp.Append("	background-color: #FFFFFF;" & vbCrLf)
        sbTemp = sbTemp.Append("}" & vbCrLf)
        sbTemp = sbTemp.Append("</style>" & vbCrLf)
        sbTemp = sbTemp.Append("</head>" & vbCrLf)
        ' The body is one centred table 625 pixels wide that holds a stack of inner tables, one
        ' per section, each with a coloured header row.
        sbTemp = sbTemp.Append("<body>" & vbCrLf)
        sbTemp = sbTemp.Append("<table width=`625` border=`0` align=`center` cellpadding=`0` cellspacing=`0` bordercolor=`#CCCCCC` bgcolor=`#FFFFFF`>" & vbCrLf)
        sbTemp = sbTemp.Append("  <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("    <td valign=`top`><table width=`100%`  border=`0` cellpadding=`3` cellspacing=`0` bordercolor=`#EDEDED` bgcolor=`#FFFFFF`>" & vbCrLf)
        sbTemp = sbTemp.Append("      <tr bgcolor=`B2B19F`>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td height=`20` colspan=`3` class=`projInfoHeader`>PROJECT INFORMATION</td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("      <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`30%` valign=`top`><table width=`100%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Name: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(sProjectName) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(sAddress) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`40%` valign=`top`><table width=`95%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Number: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(sProjectNumber) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`> Tel: " & EncodeHtmlText(sTel) & " Fax: " & EncodeHtmlText(sFax) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`30%` valign=`top`><table width=`95%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Company: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(sCompany) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("    </table>" & vbCrLf)
        sbTemp = sbTemp.Append("    <table width=`100%`  border=`0` cellpadding=`3` cellspacing=`0` bordercolor=`#EDEDED` bgcolor=`#FFFFFF`>" & vbCrLf)
        sbTemp = sbTemp.Append("      <tr bgcolor=`000000`>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td height=`20` colspan=`2`><table width=`100%`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        ' The RFI number and creation date share a black header row with white text from the
        ' projInfoHeaderRFI class.
        sbTemp = sbTemp.Append("            <td class=`projInfoHeaderRFI`>RFI #: " & EncodeHtmlText(Number) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td align=`right` class=`projInfoHeaderRFI`>Date Created: " & EncodeHtmlText(DateCreated) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          </table>" & vbCrLf)
        sbTemp = sbTemp.Append("        </td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("      <tr bgcolor=`B2B19F`>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td height=`20` colspan=`2` class=`projInfoHeader`>Contacts</td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`50%` valign=`top`><table width=`100%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Answer Company: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(AnswerCompany) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td height=`5`></td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Answered By: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(AnswerDisplayName) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td height=`5`></td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Co-Respondent: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(CoRespondent) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`50%` valign=`top`><table width=`100%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Author Company: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(AuthorCompany) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td height=`5`></td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Authored By: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(AuthorDisplayName) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td height=`5`></td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Author RFI Number: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(AuthorRFINumber) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("    </table>" & vbCrLf)
        sbTemp = sbTemp.Append("    <table width=`100%`  border=`0` cellpadding=`3` cellspacing=`0` bordercolor=`#EDEDED` bgcolor=`#FFFFFF`>" & vbCrLf)
        sbTemp = sbTemp.Append("      <tr bgcolor=`B2B19F`>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td height=`20` colspan=`3` class=`projInfoHeader`>Details</td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("      <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`30%` valign=`top`><table width=`100%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Subject: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(Subject) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`40%` valign=`top`><table width=`95%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Discipline: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(Discipline) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`30%` valign=`top`><table width=`95%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Category: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(Category) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("    </table>" & vbCrLf)
        ' Question with Date Required, then Suggestion, then Answer with Date Answered follow as
        ' three separate tables divided by horizontal rules. The question and answer tables give
        ' 75% of the width to the text and 25% to the date.
        sbTemp = sbTemp.Append("    <hr width=`98%` color=`#EDEDED` noshade>" & vbCrLf)
        sbTemp = sbTemp.Append("    <table width=`100%`  border=`0` cellpadding=`3` cellspacing=`0` bordercolor=`#EDEDED` bgcolor=`#FFFFFF`>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`75%` valign=`top`><table width=`100%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Question: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(Question) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`25%` valign=`top`><table width=`95%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Date Required: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(DateRequired) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("    </table>" & vbCrLf)
        sbTemp = sbTemp.Append("    <hr width=`98%` color=`#EDEDED` noshade>" & vbCrLf)
        sbTemp = sbTemp.Append("    <table width=`100%`  border=`0` cellpadding=`3` cellspacing=`0` bordercolor=`#EDEDED` bgcolor=`#FFFFFF`>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`100%` valign=`top`><table width=`100%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Suggestion: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(Suggestion) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("    </table>" & vbCrLf)
        sbTemp = sbTemp.Append("    <hr width=`98%` color=`#EDEDED` noshade>" & vbCrLf)
        sbTemp = sbTemp.Append("    <table width=`100%`  border=`0` cellpadding=`3` cellspacing=`0` bordercolor=`#EDEDED` bgcolor=`#FFFFFF`>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`75%` valign=`top`><table width=`100%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Answer: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(Answer) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td width=`25%` valign=`top`><table width=`95%`  border=`0` cellspacing=`0` cellpadding=`0`>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectTextBold`>Date Answered: </td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("          <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("            <td class=`projectText`>" & EncodeHtmlText(DateResponded) & "</td>" & vbCrLf)
        sbTemp = sbTemp.Append("          </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        </table></td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("    </table>" & vbCrLf)
        sbTemp = sbTemp.Append("    <table width=`100%`  border=`0` cellpadding=`3` cellspacing=`0` bordercolor=`#EDEDED` bgcolor=`#FFFFFF`>" & vbCrLf)
        sbTemp = sbTemp.Append("      <tr bgcolor=`B2B19F`>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td height=`20` colspan=`3` class=`projInfoHeader`>Documents</td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("      <tr>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td class=`projectTextBold`>Name</td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td class=`projectTextBold`>Number</td>" & vbCrLf)
        sbTemp = sbTemp.Append("        <td class=`projectTextBold`>Version</td>" & vbCrLf)
        sbTemp = sbTemp.Append("      </tr>" & vbCrLf)

        ' Each link's ExtendedInformation is split on "||", and only segments 0, 4 and 5 are
        ' shown, as Name, Number and Version. The text must produce at least six segments,
        ' otherwise the index 4 or 5 lookup throws before the file is written. Example: "Plan A
        ' ||x||y||z||D-101||3" gives Name "Plan A", Number "D-101" and Version "3"; only the name
        ' is trimmed.
        For Each oLinkInfo In Links

            sLines = Split(oLinkInfo.ExtendedInformation, "||")

            sbTemp = sbTemp.Append("      <tr>" & vbCrLf)
            sbTemp = sbTemp.Append("        <td class=`projectText`>" & EncodeHtmlText(sLines(0).Trim()) & "</td>" & vbCrLf)
            sbTemp = sbTemp.Append("        <td class=`projectText`>" & EncodeHtmlText(sLines(4)) & "</td>" & vbCrLf)
            sbTemp = sbTemp.Append("        <td class=`projectText`>" & EncodeHtmlText(sLines(5)) & "</td>" & vbCrLf)
            sbTemp = sbTemp.Append("      </tr>" & vbCrLf)

        Next

        sbTemp = sbTemp.Append("    </table>" & vbCrLf)
        sbTemp = sbTemp.Append("    </td>" & vbCrLf)
        sbTemp = sbTemp.Append("  </tr>" & vbCrLf)
        sbTemp = sbTemp.Append("</table>" & vbCrLf)
        sbTemp = sbTemp.Append("</body>" & vbCrLf)
        sbTemp = sbTemp.Append("</html>" & vbCrLf)

        sContent = sbTemp.ToString
        ' The markup above writes backticks in place of double quotes so the string literals need
        ' no doubled quotes, and this pass turns every backtick on the page into a quote
        ' character. Field values come through unchanged only because EncodeHtmlText has already
        ' turned their backticks into &#96;. Any value appended without that encoding would have
        ' its backticks rewritten as well.
        sContent = sContent.Replace("`", Chr(34))
        ' The target file is opened and truncated only once the content has been built.
        Dim oWriter As New System.IO.StreamWriter(sRFIPath, False)
        ' The Finally closes the writer even if Write throws, releasing the file handle. Without
        ' an encoding argument the StreamWriter writes UTF-8, which matches the charset in the
        ' meta tag.
        Try
            oWriter.Write(sContent)
        Finally
            oWriter.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Private and Shared, and called only from SaveRFIHTML. Nothing comes back as an empty string,
    ''' so a property set to Nothing prints as an empty cell instead of failing.
    ''' </summary>
    Private Shared Function EncodeHtmlText(ByVal sText As String) As String

        If sText Is Nothing Then
            Return ""
        End If

        ' & must be replaced first, because replacing it later would turn the &amp; inside "&lt;"
        ' and the other entities into "&amp;lt;". Backtick is encoded as well, so the closing
        ' backtick-to-quote pass in SaveRFIHTML cannot alter user text. Example: A<B & `x` becomes
        ' A&lt;B &amp; &#96;x&#96;.
        Return sText.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&#39;").Replace("`", "&#96;")

    End Function

    ''' <summary>
    ''' Draws the record onto an in-memory letter-size page, converts it through the DFM object and
    ''' saves it as a TIFF at sRFIPath. Coordinates are in inches from the top-left corner, with
    ''' content between x = 0.5 and x = 8. Any failure is logged through DFM and not rethrown, so
    ''' callers cannot detect failure through exceptions.
    ''' </summary>
    Public Sub SaveRFITiff(ByVal sRFIPath As String, ByVal oProduct As PelnoRa.DORVODOR_LANLAREL_Product)

        ' Sizes are built on a 9.5-point base: 11.5 points for body text, 12-point bold for
        ' headings and 6 points for the footer. Font units default to points, so the text keeps
        ' its physical size after PageUnit changes to inches.
        Dim ArialFont As New Font("Arial", 9.5 + 2, FontStyle.Regular)
        Dim ArialFont_Header As New Font("Arial", 9.5 + 2.5, FontStyle.Bold)
        Dim ArialFont_Tiny As New Font("Arial", 9.5 - 3.5, FontStyle.Regular)
        ' The width is in page units, which become inches once PageUnit is set below. 0.0275
        ' inches is 11 pixels at 400 dpi.
        Dim FramePen As New Pen(Color.Black, 0.0275)
        Dim oGraphic As Graphics = Nothing
        ' This one StringFormat is shared by every DrawString that takes a format, and its
        ' Alignment and LineAlignment change as drawing goes on. Each call uses whatever values
        ' the earlier steps left, so any draw that is inserted or moved must set both values
        ' itself.
        Dim sf As New StringFormat

        Dim bmOriginal As Bitmap = Nothing
        Dim bmG4 As Bitmap = Nothing

        Try

            Dim oAttribute As PelnoRa.DORVODOR_LANLAREL_Attribute_2
            Dim oLinkInfo As PelnoRa.DORVODOR_LANLAREL_LinkInfo
            Dim sLines() As String
            Dim sProjectName As String = ""
            Dim sAddress As String = ""
            Dim sProjectNumber As String = ""
            Dim sTel As String = ""
            Dim sFax As String = ""
            Dim sCompany As String = ""
            ' Row counter for the documents table. It is a Single so it multiplies directly with
            ' the 0.2F row height.
            Dim iCounter As Single = 0
            Dim rectArea As RectangleF

            ' Same lookup as in SaveRFIHTML: fixed IDs for project name and number,
            ' case-insensitive DisplayName or Description for the other four, and the last match
            ' wins.
            For Each oAttribute In oProduct.Attributes

                If oAttribute.ID = "SYS_ATTR3" Then

                    sProjectName = oAttribute.Value

                End If

                If oAttribute.ID = "SYS_ATTR4" Then

                    sProjectNumber = oAttribute.Value

                End If

                If oAttribute.DisplayName.ToUpper() = "ADDRESS" Or oAttribute.Description.ToUpper() = "ADDRESS" Then

                    sAddress = oAttribute.Value

                End If

                If oAttribute.DisplayName.ToUpper() = "JOBTEL" Or oAttribute.Description.ToUpper() = "JOBTEL" Then

                    sTel = oAttribute.Value

                End If

                If oAttribute.DisplayName.ToUpper() = "JOBFAX" Or oAttribute.Description.ToUpper() = "JOBFAX" Then

                    sFax = oAttribute.Value

                End If

                If oAttribute.DisplayName.ToUpper() = "COMPANYNAME" Or oAttribute.Description.ToUpper() = "COMPANYNAME" Then

                    sCompany = oAttribute.Value

                End If

            Next

            ' 8.5 × 400 = 3400 by 11 × 400 = 4400 pixels, which SetResolution(400, 400) makes
            ' exactly 8.5 by 11 inches. At four bytes per pixel the bitmap holds 3400 × 4400 × 4 =
            ' 59,840,000 bytes.
            bmOriginal = New Bitmap(CInt(8.5 * 400), CInt(11 * 400), System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
            bmOriginal.SetResolution(400, 400)
            oGraphic = Graphics.FromImage(bmOriginal)
            ' From here on, every coordinate and pen width is in inches. That is why the
            ' rectangles below use values such as 0.5 and 7.5.
            oGraphic.PageUnit = GraphicsUnit.Inch
            oGraphic.Clear(Color.White)

            FramePen.StartCap = System.Drawing.Drawing2D.LineCap.Triangle
            FramePen.EndCap = System.Drawing.Drawing2D.LineCap.Triangle
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Near

            ' Rules at 0.75 and 1.45 inches enclose the project block. The address box is 0.4
            ' inches tall and the company box 0.6 inches, so longer text wraps inside them. With
            ' the default format flags, text that runs past a box's edge is clipped.
            oGraphic.DrawLine(FramePen, 0.5F, 0.75F, 8, 0.75F)
            rectArea = New RectangleF(0.5, 0.8, 2.4, 0.2)
            oGraphic.DrawString(sProjectName, ArialFont_Header, Brushes.Black, rectArea)
            rectArea = New RectangleF(0.5, 1, 2.4, 0.4)
            oGraphic.DrawString(sAddress, ArialFont, Brushes.Black, rectArea)
            rectArea = New RectangleF(3, 0.8, 2.4, 0.2)
            oGraphic.DrawString("Project # " & sProjectNumber, ArialFont_Header, Brushes.Black, rectArea)

            ' Tel and Fax are drawn only when not blank, so an empty value leaves the line out
            ' instead of printing a bare label.
            If sTel.Trim <> "" Then
                rectArea = New RectangleF(3, 1, 2.4, 0.2)
                oGraphic.DrawString("Tel: " & sTel, ArialFont, Brushes.Black, rectArea)
            End If

            If sFax.Trim <> "" Then
                rectArea = New RectangleF(3, 1.2, 2.4, 0.2)
                oGraphic.DrawString("Fax: " & sFax, ArialFont, Brushes.Black, rectArea)
            End If

            rectArea = New RectangleF(5.5, 0.8, 2.4, 0.6)
            oGraphic.DrawString(sCompany, ArialFont_Header, Brushes.Black, rectArea)

            oGraphic.DrawLine(FramePen, 0.5F, 1.45F, 8, 1.45F)

            FramePen.Width = -1 'reset back to default pen size

            ' A black band from 1.6 to 1.85 inches carries white text. The RFI number is
            ' left-aligned in the left 3.6 inches and the creation date right-aligned in the right
            ' 3.6 inches, both centred vertically by sf.
            oGraphic.FillRectangle(Brushes.Black, 0.5F, 1.6F, 7.5F, 0.25F)
            rectArea = New RectangleF(0.5, 1.6, 3.6, 0.25)
            oGraphic.DrawString("RFI #: " & Number, ArialFont_Header, Brushes.White, rectArea, sf)
            sf.Alignment = StringAlignment.Far
            rectArea = New RectangleF(4.4, 1.6, 3.6, 0.25)
            oGraphic.DrawString("Date Created: " & DateCreated.Trim(), ArialFont_Header, Brushes.White, rectArea, sf)

            ' Two outlined heading boxes, each 3.7 inches wide, leave a 0.1-inch gap between x =
            ' 4.2 and 4.3. Each box holds two 1.8-inch labels, and the four values below reuse the
            ' same x positions: 0.5, 2.4, 4.3 and 6.2.
            oGraphic.DrawRectangle(FramePen, 0.5F, 1.9F, 3.7F, 0.25F)
            oGraphic.DrawRectangle(FramePen, 4.3F, 1.9F, 3.7F, 0.25F)
            sf.Alignment = StringAlignment.Near
            rectArea = New RectangleF(0.5, 1.9, 1.8, 0.25)
            oGraphic.DrawString("Answer Company", ArialFont_Header, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(2.4, 1.9, 1.8, 0.25)
            oGraphic.DrawString("Answered By", ArialFont_Header, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(4.3, 1.9, 1.8, 0.25)
            oGraphic.DrawString("Author Company", ArialFont_Header, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(6.2, 1.9, 1.8, 0.25)
            oGraphic.DrawString("Authored By", ArialFont_Header, Brushes.Black, rectArea, sf)

            ' Values are top-aligned in boxes 0.6 inches tall, so multi-line names wrap downward
            ' from just under their headings.
            sf.LineAlignment = StringAlignment.Near
            rectArea = New RectangleF(0.5, 2.2, 1.8, 0.6)
            oGraphic.DrawString(AnswerCompany, ArialFont, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(2.4, 2.2, 1.8, 0.6)
            oGraphic.DrawString(AnswerDisplayName, ArialFont, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(4.3, 2.2, 1.8, 0.6)
            oGraphic.DrawString(AuthorCompany, ArialFont, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(6.2, 2.2, 1.8, 0.6)
            oGraphic.DrawString(AuthorDisplayName, ArialFont, Brushes.Black, rectArea, sf)

            FramePen.Width = 0.0275

            ' A thick divider under the contact values, drawn as two segments that leave the same
            ' 0.1-inch gap as the boxes above.
            oGraphic.DrawLine(FramePen, 0.5F, 2.85F, 4.2F, 2.85F)
            oGraphic.DrawLine(FramePen, 4.3F, 2.85F, 8, 2.85F)

            FramePen.Width = -1

            oGraphic.DrawRectangle(FramePen, 0.5F, 2.9F, 3.7F, 0.25F)
            oGraphic.DrawRectangle(FramePen, 4.3F, 2.9F, 3.7F, 0.25F)
            sf.LineAlignment = StringAlignment.Center
            rectArea = New RectangleF(0.5, 2.9, 3.7, 0.25)
            oGraphic.DrawString("Co-Respondent", ArialFont_Header, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(4.3, 2.9, 3.7, 0.25)
            oGraphic.DrawString("Author RFI Number", ArialFont_Header, Brushes.Black, rectArea, sf)

            sf.LineAlignment = StringAlignment.Near
            rectArea = New RectangleF(0.5, 3.2, 3.7, 0.2)
            oGraphic.DrawString(CoRespondent, ArialFont, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(4.3, 3.2, 3.7, 0.2)
            oGraphic.DrawString(AuthorRFINumber, ArialFont, Brushes.Black, rectArea, sf)

            ' Subject, Discipline and Category headings share one 7.5-inch box, with columns
            ' starting at 0.5, 3 and 5.3 inches. Their values sit 0.3 inches lower in boxes 0.2
            ' inches tall. An 11.5-point line is about 0.16 inches, so only one line of each value
            ' fits.
            oGraphic.DrawRectangle(FramePen, 0.5F, 3.45F, 7.5F, 0.25F)
            sf.LineAlignment = StringAlignment.Center
            rectArea = New RectangleF(0.5, 3.45, 2.4, 0.25)
            oGraphic.DrawString("Subject", ArialFont_Header, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(3, 3.45, 2.2, 0.25)
            oGraphic.DrawString("Discipline", ArialFont_Header, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(5.3, 3.45, 2.7, 0.25)
            oGraphic.DrawString("Category", ArialFont_Header, Brushes.Black, rectArea, sf)
            sf.LineAlignment = StringAlignment.Near
            rectArea = New RectangleF(0.5, 3.75, 2.4, 0.2)
            oGraphic.DrawString(Subject, ArialFont, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(3, 3.75, 2.2, 0.2)
            oGraphic.DrawString(Discipline, ArialFont, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(5.3, 3.75, 2.7, 0.2)
            oGraphic.DrawString(Category, ArialFont, Brushes.Black, rectArea, sf)

            oGraphic.DrawRectangle(FramePen, 0.5F, 4.05F, 7.5F, 0.25F)
            rectArea = New RectangleF(0.5, 4.05, 3.7, 0.25)
            sf.LineAlignment = StringAlignment.Center
            oGraphic.DrawString("Question", ArialFont_Header, Brushes.Black, rectArea, sf)
            sf.Alignment = StringAlignment.Far
            rectArea = New RectangleF(4.3, 4.05, 3.7, 0.25)
            ' The required date shares the Question heading row and is right-aligned by switching
            ' sf to Far. The next line sets Alignment back to Near because the draws that follow
            ' expect left alignment.
            oGraphic.DrawString("Date Required: " & DateRequired, ArialFont_Header, Brushes.Black, rectArea, sf)
            sf.Alignment = StringAlignment.Near

            ' Question, Suggestion and Answer each get a box 7.5 by 1.2 inches under their
            ' heading. Longer text wraps and is cut off at the bottom edge of its box.
            rectArea = New RectangleF(0.5, 4.35, 7.5, 1.2)
            sf.LineAlignment = StringAlignment.Near
            oGraphic.DrawString(Question, ArialFont, Brushes.Black, rectArea, sf)

            oGraphic.DrawRectangle(FramePen, 0.5F, 5.6F, 7.5F, 0.25F)
            rectArea = New RectangleF(0.5, 5.6, 7.5, 0.25)
            sf.LineAlignment = StringAlignment.Center
            oGraphic.DrawString("Suggestion", ArialFont_Header, Brushes.Black, rectArea, sf)

            rectArea = New RectangleF(0.5, 5.9, 7.5, 1.2)
            sf.LineAlignment = StringAlignment.Near
            oGraphic.DrawString(Suggestion, ArialFont, Brushes.Black, rectArea, sf)

            ' The Answer heading repeats the Question layout, with the response date right-aligned
            ' on the same row.
            oGraphic.DrawRectangle(FramePen, 0.5F, 7.15F, 7.5F, 0.25F)
            rectArea = New RectangleF(0.5, 7.15, 3.7, 0.25)
            sf.LineAlignment = StringAlignment.Center
            oGraphic.DrawString("Answer", ArialFont_Header, Brushes.Black, rectArea, sf)
            sf.Alignment = StringAlignment.Far
            rectArea = New RectangleF(4.3, 7.15, 3.7, 0.25)
            oGraphic.DrawString("Date Answered: " & DateResponded, ArialFont_Header, Brushes.Black, rectArea, sf)

            sf.Alignment = StringAlignment.Near

            rectArea = New RectangleF(0.5, 7.45, 7.5, 1.2)
            sf.LineAlignment = StringAlignment.Near
            oGraphic.DrawString(Answer, ArialFont, Brushes.Black, rectArea, sf)
            FramePen.Width = 0.0275

            ' A thick rule at 8.7 inches separates the answer area from the documents table below
            ' it.
            oGraphic.DrawLine(FramePen, 0.5F, 8.7F, 8, 8.7F)

            FramePen.Width = -1
            oGraphic.DrawRectangle(FramePen, 0.5F, 8.75F, 7.5F, 0.25F)

            rectArea = New RectangleF(0.5, 8.75, 2.4, 0.25)
            sf.LineAlignment = StringAlignment.Center
            oGraphic.DrawString("Name", ArialFont_Header, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(3, 8.75, 2.2, 0.25)
            oGraphic.DrawString("Number", ArialFont_Header, Brushes.Black, rectArea, sf)
            rectArea = New RectangleF(5.3, 8.75, 2.7, 0.25)
            oGraphic.DrawString("Version", ArialFont_Header, Brushes.Black, rectArea, sf)

            ' Document rows do not continue onto another page. Row k, counting from 0, starts at
            ' 9.05 + 0.2k inches, so k = 2 starts at 9.45 and k = 6 at 10.25, which reaches the
            ' footer band that begins at 10.4. sf still holds Near alignment and Center line
            ' alignment from the headings. ExtendedInformation must split into at least six
            ' segments, as in SaveRFIHTML, but here all three values are trimmed.
            For Each oLinkInfo In Links

                sLines = Split(oLinkInfo.ExtendedInformation, "||")

                rectArea = New RectangleF(0.5, 9.05F + (iCounter * 0.2F), 2.4, 0.2)
                oGraphic.DrawString(sLines(0).Trim(), ArialFont, Brushes.Black, rectArea, sf)
                rectArea = New RectangleF(3, 9.05F + (iCounter * 0.2F), 2.2, 0.2)
                oGraphic.DrawString(sLines(4).Trim(), ArialFont, Brushes.Black, rectArea, sf)
                rectArea = New RectangleF(5.3, 9.05F + (iCounter * 0.2F), 2.7, 0.2)
                oGraphic.DrawString(sLines(5).Trim(), ArialFont, Brushes.Black, rectArea, sf)

                iCounter += 1

            Next

            sf.Alignment = StringAlignment.Far
            sf.LineAlignment = StringAlignment.Far
            ' Footer band 0.1 inches tall at 10.4 inches. The generated date is drawn
            ' right-aligned and the fixed caption left-aligned into the same rectangle, both
            ' pushed to its bottom edge by LineAlignment Far. ToShortDateString uses the current
            ' culture's short date format.
            rectArea = New RectangleF(0.5, 10.4, 7.5, 0.1)
            oGraphic.DrawString("Generated " & Now.ToShortDateString(), ArialFont_Tiny, Brushes.Black, rectArea, sf)

            sf.Alignment = StringAlignment.Near
            oGraphic.DrawString("Garvador Systems LANLAREL", ArialFont_Tiny, Brushes.Black, rectArea, sf)

            ' Drawing is finished before the bitmap is converted. Setting the variable to Nothing
            ' stops the Finally block from disposing it a second time.
            oGraphic.Dispose()
            oGraphic = Nothing

            ' bmG4 is Nothing until this call, so the call has to fill it. Otherwise the save
            ' throws and the failure ends up in the Catch.
            m_DFM.ConvertToG4Tiff(bmOriginal, bmG4, False, 0, 0)

            ' The bitmap is passed as a one-element array, so the saved file has a single page.
            DFM_Core.Functions.Imaging.SaveG4Tiff(sRFIPath, New Bitmap() {bmG4})

        Catch ex As Exception

            ' Logging has its own Try with an empty Catch, so a failure while logging, including
            ' an unset DFM, is absorbed and SaveRFITiff still returns normally.
            Try

                ' The product name and file version of the assembly that called this method go to
                ' the remote log, together with the built message and the full exception text.
                Dim oFileVersionInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly.Location)
                DFM.Remote.CreateExceptionLogEntry(DFM_Core.Functions.BuildExceptionMessage(ex, vbCrLf), ex.ToString, "Unhandled exception in SaveRFITiff", oFileVersionInfo.ProductName, oFileVersionInfo.FileVersion, "", "")

            Catch
            End Try

        Finally

            ' Finally disposes every GDI+ object whether or not drawing succeeded. Each one is
            ' checked for Nothing because a failure can happen before bmOriginal or bmG4
            ' exist.
            If ArialFont IsNot Nothing Then
                ArialFont.Dispose()
                ArialFont = Nothing
            End If

            If ArialFont_Header IsNot Nothing Then
                ArialFont_Header.Dispose()
                ArialFont_Header = Nothing
            End If

            If ArialFont_Tiny IsNot Nothing Then
                ArialFont_Tiny.Dispose()
                ArialFont_Tiny = Nothing
            End If

            If FramePen IsNot Nothing Then
                FramePen.Dispose()
                FramePen = Nothing
            End If

            If sf IsNot Nothing Then
                sf.Dispose()
                sf = Nothing
            End If

            If bmOriginal IsNot Nothing Then
                bmOriginal.Dispose()
                bmOriginal = Nothing
            End If

            If bmG4 IsNot Nothing Then
                bmG4.Dispose()
                bmG4 = Nothing
            End If

            If oGraphic IsNot Nothing Then
                oGraphic.Dispose()
                oGraphic = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Replaces the object's contents with an XML file written by SaveRFIXML. ClearAll runs first,
    ''' so links from an earlier load are not kept. With the schema that SaveRFIXML embeds, ReadXml
    ''' recreates the Boolean columns for IsOfficial, IsClosed and BaseImage. The
    ''' RequestForInformation table must exist, otherwise the row loop has no table to read.
    ''' </summary>
    Public Sub LoadRFIXML(ByVal sRFIPath As String)

        Dim oDS As New System.Data.DataSet
        Dim oRow As System.Data.DataRow

        ClearAll()

        oDS.ReadXml(sRFIPath)

        ' Each row is applied in turn, so if the table holds several rows, the values of the last
        ' one remain; SaveRFIXML writes only one. Columns missing from the file read as empty
        ' strings or False through the field helpers.
        For Each oRow In oDS.Tables("RequestForInformation").Rows

            ' The ID goes straight into the backing field because ItemGUID is read-only. An empty
            ' column leaves the object in the no-ID state.
            sItemGUID = GetStringFieldFromRow(oRow, "ItemGUID")
            Number = GetStringFieldFromRow(oRow, "Number")
            Subject = GetStringFieldFromRow(oRow, "Subject")
            IsOfficial = GetBooleanFieldFromRow(oRow, "IsOfficial")
            IsClosed = GetBooleanFieldFromRow(oRow, "IsClosed")
            DateCreated = GetStringFieldFromRow(oRow, "DateCreated")
            DateRequired = GetStringFieldFromRow(oRow, "DateRequired")
            DateResponded = GetStringFieldFromRow(oRow, "DateResponded")
            Importance = GetStringFieldFromRow(oRow, "Importance")
            Discipline = GetStringFieldFromRow(oRow, "Discipline")
            Category = GetStringFieldFromRow(oRow, "Category")
            AuthorEntityID = GetStringFieldFromRow(oRow, "AuthorEntityID")
            AuthorCompany = GetStringFieldFromRow(oRow, "AuthorCompany")
            AuthorDisplayName = GetStringFieldFromRow(oRow, "AuthorDisplayName")
            AuthorRFINumber = GetStringFieldFromRow(oRow, "AuthorRFINumber")
            AnswerEntityID = GetStringFieldFromRow(oRow, "AnswerEntityID")
            AnswerCompany = GetStringFieldFromRow(oRow, "AnswerCompany")
            AnswerDisplayName = GetStringFieldFromRow(oRow, "AnswerDisplayName")
            CoRespondent = GetStringFieldFromRow(oRow, "CoRespondent")
            Question = GetStringFieldFromRow(oRow, "Question")
            Suggestion = GetStringFieldFromRow(oRow, "Suggestion")
            Answer = GetStringFieldFromRow(oRow, "Answer")
            Comments = GetStringFieldFromRow(oRow, "Comments")
            Sketches = GetStringFieldFromRow(oRow, "Sketches")
            SpecSection = GetStringFieldFromRow(oRow, "SpecSection")
            ' The file's LastModified column feeds PrologEditDateUTC, matching the column name
            ' SaveRFIXML writes.
            PrologEditDateUTC = GetStringFieldFromRow(oRow, "LastModified")
            oParentInfo.Company_DisplayName = GetStringFieldFromRow(oRow, "Company_DisplayName")
            oParentInfo.Company_ID = GetStringFieldFromRow(oRow, "Company_ID")
            oParentInfo.LANLAREL_DisplayName = GetStringFieldFromRow(oRow, "LANLAREL_DisplayName")
            oParentInfo.LANLAREL_ID = GetStringFieldFromRow(oRow, "LANLAREL_ID")
            oParentInfo.Folder_DisplayName = GetStringFieldFromRow(oRow, "Folder_DisplayName")
            oParentInfo.Folder_ID = GetStringFieldFromRow(oRow, "Folder_ID")
            oParentInfo.Library_ID = GetStringFieldFromRow(oRow, "Library_ID")
            oParentInfo.Owner_DisplayName = GetStringFieldFromRow(oRow, "Owner_DisplayName")
            oParentInfo.Owner_ID = GetStringFieldFromRow(oRow, "Owner_ID")
            oParentInfo.Product_ID = GetStringFieldFromRow(oRow, "Product_ID")
            oParentInfo.Product_DisplayName = GetStringFieldFromRow(oRow, "Product_DisplayName")
            oParentInfo.Type_DisplayName = GetStringFieldFromRow(oRow, "Type_DisplayName")
            oParentInfo.Type_ID = GetStringFieldFromRow(oRow, "Type_ID")

        Next

        Dim oInfo As LANLAREL_LinkInfoRFI

        ' The Links table is optional. A file without it loads with the empty list that ClearAll
        ' created.
        If oDS.Tables.Contains("Links") = True Then

            ' Each row becomes a new LANLAREL_LinkInfoRFI, the type that Row and Item cast to.
            ' Missing columns give empty strings, and a missing BaseImage gives False.
            For Each oRow In oDS.Tables("Links").Rows

                oInfo = New LANLAREL_LinkInfoRFI
                oInfo.ID = GetStringFieldFromRow(oRow, "ID")
                oInfo.LinkType = GetStringFieldFromRow(oRow, "LinkType")
                oInfo.LoadingObjectID = GetStringFieldFromRow(oRow, "LoadingObjectID")
                oInfo.ObjectId = GetStringFieldFromRow(oRow, "ObjectId")
                oInfo.ObjectType = GetStringFieldFromRow(oRow, "ObjectType")
                oInfo.RelationShip = GetStringFieldFromRow(oRow, "RelationShip")
                oInfo.ExtendedInformation = GetStringFieldFromRow(oRow, "ExtendedInformation")
                oInfo.FolderID = GetStringFieldFromRow(oRow, "FolderID")
                oInfo.BaseImage = GetBooleanFieldFromRow(oRow, "BaseImage")
                Links.Add(oInfo)
                oInfo = Nothing

            Next

        End If

        oDS.Dispose()

    End Sub

    ''' <summary>
    ''' Writes the record to sRFIPath as an XML DataSet with its schema embedded: one
    ''' RequestForInformation row, plus one Links row per entry. SetRFISchemaXSD has to run before
    ''' any row is created because it builds both tables. WriteXml replaces any existing file at the
    ''' path.
    ''' </summary>
    Public Sub SaveRFIXML(ByVal sRFIPath As String)

        Dim oDS As New System.Data.DataSet
        Dim oRow As System.Data.DataRow
        SetRFISchemaXSD(oDS)
        oRow = oDS.Tables("RequestForInformation").NewRow()

        ' An empty ID is filled from DFM_Core.Functions.GetGUID for this file only. sItemGUID
        ' stays empty, so saving the same object again without reloading calls GetGUID again.
        If sItemGUID = "" Then
            oRow.Item("ItemGUID") = DFM_Core.Functions.GetGUID
        Else
            oRow.Item("ItemGUID") = sItemGUID
        End If

        oRow.Item("Number") = Number
        oRow.Item("Subject") = Subject
        ' The flags go into Boolean columns, so the XML holds true or false text, which LoadRFIXML
        ' turns back into Booleans with CBool.
        oRow.Item("IsOfficial") = IsOfficial
        oRow.Item("IsClosed") = IsClosed
        oRow.Item("DateCreated") = DateCreated
        oRow.Item("DateRequired") = DateRequired
        oRow.Item("DateResponded") = DateResponded
        oRow.Item("Importance") = Importance
        oRow.Item("Discipline") = Discipline
        oRow.Item("Category") = Category
        oRow.Item("AuthorEntityID") = AuthorEntityID
        oRow.Item("AuthorCompany") = AuthorCompany
        oRow.Item("AuthorDisplayName") = AuthorDisplayName
        oRow.Item("AuthorRFINumber") = AuthorRFINumber
        oRow.Item("AnswerEntityID") = AnswerEntityID
        oRow.Item("AnswerCompany") = AnswerCompany
        oRow.Item("AnswerDisplayName") = AnswerDisplayName
        oRow.Item("CoRespondent") = CoRespondent
        oRow.Item("Question") = Question
        oRow.Item("Suggestion") = Suggestion
        oRow.Item("Answer") = Answer
        oRow.Item("Comments") = Comments
        oRow.Item("Sketches") = Sketches
        oRow.Item("SpecSection") = SpecSection
        oRow.Item("LastModified") = PrologEditDateUTC
        oRow.Item("Company_DisplayName") = oParentInfo.Company_DisplayName
        oRow.Item("Company_ID") = oParentInfo.Company_ID
        oRow.Item("LANLAREL_DisplayName") = oParentInfo.LANLAREL_DisplayName
        oRow.Item("LANLAREL_ID") = oParentInfo.LANLAREL_ID
        oRow.Item("Folder_DisplayName") = oParentInfo.Folder_DisplayName
        oRow.Item("Folder_ID") = oParentInfo.Folder_ID
        oRow.Item("Library_ID") = oParentInfo.Library_ID
        oRow.Item("Owner_DisplayName") = oParentInfo.Owner_DisplayName
        oRow.Item("Owner_ID") = oParentInfo.Owner_ID
        oRow.Item("Product_ID") = oParentInfo.Product_ID
        oRow.Item("Product_DisplayName") = oParentInfo.Product_DisplayName
        oRow.Item("Type_DisplayName") = oParentInfo.Type_DisplayName
        oRow.Item("Type_ID") = oParentInfo.Type_ID
        ' The row is added only after every column is set, so the primary-key check sees the final
        ' ItemGUID.
        oDS.Tables("RequestForInformation").Rows.Add(oRow)

        Dim iCounter As Integer

        ' Links.Row is 1-based, hence the loop from 1 to Count. With no links the body never runs,
        ' and the Links table is written empty.
        For iCounter = 1 To Links.Count

            oRow = oDS.Tables("Links").NewRow()
            ' Design_ID is written from the saved row's ItemGUID, and LoadRFIXML does not read it back.
            oRow.Item("Design_ID") = oDS.Tables("RequestForInformation").Rows(0).Item("ItemGUID")
            oRow.Item("ID") = Links.Row(iCounter).ID
            oRow.Item("LinkType") = Links.Row(iCounter).LinkType
            oRow.Item("LoadingObjectID") = Links.Row(iCounter).LoadingObjectID
            oRow.Item("ObjectId") = Links.Row(iCounter).ObjectId
            oRow.Item("ObjectType") = Links.Row(iCounter).ObjectType
            oRow.Item("RelationShip") = Links.Row(iCounter).RelationShip
            oRow.Item("ExtendedInformation") = Links.Row(iCounter).ExtendedInformation
            oRow.Item("FolderID") = Links.Row(iCounter).FolderID
            oRow.Item("BaseImage") = Links.Row(iCounter).BaseImage
            oDS.Tables("Links").Rows.Add(oRow)
            oRow = Nothing

        Next

        ' WriteSchema writes the table and column definitions into the file, including the
        ' ItemGUID key and the Boolean types, so LoadRFIXML gets typed columns back.
        oDS.WriteXml(sRFIPath, System.Data.XmlWriteMode.WriteSchema)
        oDS.Dispose()

    End Sub

    ''' <summary>
    ''' Builds the two-table shape that SaveRFIXML fills. CaseSensitive = False makes string
    ''' comparisons in the tables ignore case, including the primary-key check on ItemGUID.
    ''' DataSetName becomes the root element name in the written XML.
    ''' </summary>
    Private Sub SetRFISchemaXSD(ByRef oDS As DataSet)

        oDS.CaseSensitive = False
        oDS.DataSetName = "RFI"

        'RequestForInformation
        oDS.Tables.Add("RequestForInformation")

        With oDS.Tables("RequestForInformation").Columns

            .Add(New DataColumn("ItemGUID", System.Type.GetType("System.String")))
            .Add(New DataColumn("Number", System.Type.GetType("System.String")))
            .Add(New DataColumn("Subject", System.Type.GetType("System.String")))
            .Add(New DataColumn("IsOfficial", System.Type.GetType("System.Boolean")))
            .Add(New DataColumn("IsClosed", System.Type.GetType("System.Boolean")))
            .Add(New DataColumn("DateCreated", System.Type.GetType("System.String")))
            .Add(New DataColumn("DateRequired", System.Type.GetType("System.String")))
            .Add(New DataColumn("DateResponded", System.Type.GetType("System.String")))
            .Add(New DataColumn("Importance", System.Type.GetType("System.String")))
            .Add(New DataColumn("Discipline", System.Type.GetType("System.String")))
            .Add(New DataColumn("Category", System.Type.GetType("System.String")))
            .Add(New DataColumn("AuthorEntityID", System.Type.GetType("System.String")))
            .Add(New DataColumn("AuthorCompany", System.Type.GetType("System.String")))
            .Add(New DataColumn("AuthorDisplayName", System.Type.GetType("System.String")))
            .Add(New DataColumn("AuthorRFINumber", System.Type.GetType("System.String")))
            .Add(New DataColumn("AnswerEntityID", System.Type.GetType("System.String")))
            .Add(New DataColumn("AnswerCompany", System.Type.GetType("System.String")))
            .Add(New DataColumn("AnswerDisplayName", System.Type.GetType("System.String")))
            .Add(New DataColumn("CoRespondent", System.Type.GetType("System.String")))
            .Add(New DataColumn("Question", System.Type.GetType("System.String")))
            .Add(New DataColumn("Suggestion", System.Type.GetType("System.String")))
            .Add(New DataColumn("Answer", System.Type.GetType("System.String")))
            .Add(New DataColumn("Comments", System.Type.GetType("System.String")))
            .Add(New DataColumn("Sketches", System.Type.GetType("System.String")))
            .Add(New DataColumn("SpecSection", System.Type.GetType("System.String")))
            .Add(New DataColumn("LastModified", System.Type.GetType("System.String")))
            .Add(New DataColumn("Company_DisplayName", System.Type.GetType("System.String")))
            .Add(New DataColumn("Company_ID", System.Type.GetType("System.String")))
            .Add(New DataColumn("LANLAREL_DisplayName", System.Type.GetType("System.String")))
            .Add(New DataColumn("LANLAREL_ID", System.Type.GetType("System.String")))
            .Add(New DataColumn("Folder_DisplayName", System.Type.GetType("System.String")))
            .Add(New DataColumn("Folder_ID", System.Type.GetType("System.String")))
            .Add(New DataColumn("Library_ID", System.Type.GetType("System.String")))
            .Add(New DataColumn("Owner_DisplayName", System.Type.GetType("System.String")))
            .Add(New DataColumn("Owner_ID", System.Type.GetType("System.String")))
            .Add(New DataColumn("Product_ID", System.Type.GetType("System.String")))
            .Add(New DataColumn("Product_DisplayName", System.Type.GetType("System.String")))
            .Add(New DataColumn("Type_DisplayName", System.Type.GetType("System.String")))
            .Add(New DataColumn("Type_ID", System.Type.GetType("System.String")))

        End With

        'Define Keys
        Dim aKey(0) As DataColumn
        ' Column 0 is ItemGUID, so the key relies on that column staying first. As the primary key
        ' it must be non-null and unique, and SaveRFIXML always fills it.
        aKey(0) = oDS.Tables("RequestForInformation").Columns(0)
        oDS.Tables("RequestForInformation").PrimaryKey = aKey

        'Links
        oDS.Tables.Add("Links")

        ' The Links table has no key of its own and no relation to the parent table; the Design_ID
        ' column is the only tie between them.
        With oDS.Tables("Links").Columns

            .Add(New DataColumn("Design_ID", System.Type.GetType("System.String")))
            .Add(New DataColumn("ID", System.Type.GetType("System.String")))
            .Add(New DataColumn("LinkType", System.Type.GetType("System.String")))
            .Add(New DataColumn("LoadingObjectID", System.Type.GetType("System.String")))
            .Add(New DataColumn("ObjectID", System.Type.GetType("System.String")))
            .Add(New DataColumn("ObjectType", System.Type.GetType("System.String")))
            .Add(New DataColumn("Relationship", System.Type.GetType("System.String")))
            .Add(New DataColumn("ExtendedInformation", System.Type.GetType("System.String")))
            .Add(New DataColumn("FolderID", System.Type.GetType("System.String")))
            .Add(New DataColumn("BaseImage", System.Type.GetType("System.Boolean")))

        End With

    End Sub

    ''' <summary>
    ''' Returns "" both when the column is absent and when it holds DBNull, so files that lack some
    ''' columns still load. Any other value is converted with CStr.
    ''' </summary>
    Protected Function GetStringFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As String

        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return ""
            Else
                Return CStr(rowSource.Item(sFieldName))
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Nothing as a DateTime return gives DateTime.MinValue, so an absent column and a null value
    ''' read the same. Other values go through CDate, which throws if the value cannot convert.
    ''' </summary>
    Protected Function GetDateFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As DateTime

        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return Nothing
            Else
                Return CDate(rowSource.Item(sFieldName))
            End If
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Nothing as a Decimal return is zero, so an absent column, a null and a stored zero all look
    ''' the same to the caller. Other values go through CDec.
    ''' </summary>
    Protected Function GetDecimalFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As Decimal

        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return Nothing
            Else
                Return CDec(rowSource.Item(sFieldName))
            End If
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' False covers an absent column, a null and a stored false alike. Other values go through
    ''' CBool, which the loaders use for IsOfficial, IsClosed and BaseImage.
    ''' </summary>
    Protected Function GetBooleanFieldFromRow(ByRef rowSource As DataRow, ByVal sFieldName As String) As Boolean

        If rowSource.Table.Columns.Contains(sFieldName) = True Then
            If TypeOf rowSource.Item(sFieldName) Is DBNull Then
                Return False
            Else
                Return CBool(rowSource.Item(sFieldName))
            End If
        Else
            Return False
        End If

    End Function

End Class
