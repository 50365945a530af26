' Extends the toolbar button to hold an icon, a font and a menu option record.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Public NotInheritable Class MenuToolBarButton
	Inherits ToolBarButton

	Public MenuIcon As Icon
	Public MenuFont As Font

	Private menuOption As CLS_MenuOptionInfo

	Sub New()
		MyBase.New()

	End Sub

	Sub New(text As String)
		MyBase.New(text)
	End Sub

	Public Function GetMenuOptionInfo() As CLS_MenuOptionInfo
		' Created lazily, so a read never returns Nothing, even after SetMenuOptionInfo(Nothing).
		If Me.menuOption Is Nothing Then
			Me.menuOption = New CLS_MenuOptionInfo
		End If
		Return menuOption
	End Function

	Public Sub SetMenuOptionInfo(value As CLS_MenuOptionInfo)
		Me.menuOption = value
	End Sub

End Class
