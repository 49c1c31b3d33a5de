' Holds the string constants used as query-string parameter names and as the fixed values some of
' those parameters take. NameConstants supplies the keys, while ValueConstants supplies the values
' accepted for particular keys: routing, takeoff action and status check mode. Most keys are
' lowercase, but PROJECT_KEY and STATUS_CHECK_MODE keep their capitals.
Namespace Web.QueryString
  Public Class NameConstants
    Public Const PROJECT_ID As String = "projectid"
    Public Const FOLDER_ID As String = "folderid"
    Public Const ITEM_ID As String = "itemid"
    Public Const FORMAT_ID As String = "formatid"
    Public Const PORTAL_ID As String = "portalid"
    Public Const PROJECT_KEY As String = "PKEY"
    Public Const NOTIFICATION_ID As String = "nid"
    Public Const NOTIFICATION_RECIP_ID As String = "nrid"
    Public Const LIBRARY_ID As String = "libraryid" ' same as folder id but for libraries only
    Public Const BID_PACKAGE_ID As String = "bidpackageid"
    Public Const CONFIRM_ID As String = "confirmid"
    Public Const ROUTING As String = "routing"
    Public Const USER_ID As String = "userid"
    Public Const ISSUE_ID As String = "issueid"
    Public Const SUBMITTAL_ID As String = "submittalid"
    Public Const RFI_ID As String = "rfiid"
    Public Const RETURN_URL As String = "returnurl"
    Public Const ENTITY_ID As String = "entityid"
    ''' <summary>
    ''' The takeoff parameter uses the generic key "action"; its values are the TAKEOFF_ACTION_
    ''' constants in ValueConstants.
    ''' </summary>
    Public Const TAKEOFF_ACTION As String = "action"
    Public Const ORDER_ID As String = "orderid"
    Public Const STATUS_CHECK_MODE As String = "StatusCheckMode"
    Public Const VIEW_ITEM As String = "viewitem"
    Public Const TOKEN_ID As String = "tokenid"

    ' PDMHostSubscribe.aspx querystring
    Public Const PDMHOST_LOGIN_SHOW_REGISTRATION As String = "p1"
    Public Const PDMHOST_LOGIN_SHOW_FAX_KEY As String = "p2"

  End Class

  ''' <summary>
  ''' Each group of constants here pairs with one key from NameConstants, so a new value belongs
  ''' beside its key's group.
  ''' </summary>
  Public Class ValueConstants
    ' ROUTING  querystring values
    Public Const ROUTING_EXTERNAL As String = "External"
    Public Const ROUTING_INTERNAL As String = "Internal"
    'TakeOff related
    Public Const TAKEOFF_ACTION_GET_PROJECT_STRUCTURE As String = "DP"
    Public Const TAKEOFF_ACTION_DOWNLOAD_ITEM As String = "DI"
    'Status check values
    Public Const STATUS_CHECK_MODE_DETAILED As String = "detailed"
  End Class
End Namespace
