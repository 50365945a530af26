''' <summary>
''' The wait window some forms name GeneralWaitForm: the same window as WaitForm1.
''' </summary>
Public Class GeneralWaitForm
    Inherits WaitForm1

End Class
