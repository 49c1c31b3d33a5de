''' <summary>
''' Declares two classes that have no members.
''' </summary>
Public Class DORVODOR_LANLAREL_MyProduct

End Class

Public Class DORVODOR_LANLAREL_MyProductCollection


End Class
