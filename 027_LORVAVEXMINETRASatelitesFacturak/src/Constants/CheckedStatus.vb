''' <summary>
''' Checked statuses; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum CheckedStatus
    Yes
End Enum
