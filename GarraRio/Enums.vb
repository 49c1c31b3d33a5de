''' <summary>
''' Button number given to DFM_Functions.ShowAlert as its default button (iDefaultButton).
''' </summary>
Public Enum AlertButtons As Integer
    OK = 1
End Enum
