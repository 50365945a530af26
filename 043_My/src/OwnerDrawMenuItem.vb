' Makes a WinForms menu item that draws itself. Both constructors turn on OwnerDraw and use the
' system menu font, so Windows calls OnMeasureItem to size the item and then OnDrawItem to paint
' it. Both methods place the text after the icon width, or after 32 pixels when there is no icon,
' plus 10. They also show hotkey prefixes and set a tab stop at 50.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Public NotInheritable Class OwnerDrawMenuItem : Inherits MenuItem

    Private infOpcion As CLS_MenuOptionInfo
    Public MenuIcon As Icon
    Public MenuFont As Font

    Sub New(ByVal Texto As String)
        MyBase.New(Texto)
        Me.OwnerDraw = True
        MenuFont = SystemInformation.MenuFont
    End Sub

    Sub New(ByVal Texto As String, ByVal Manejador As System.EventHandler)
        MyBase.New(Texto, Manejador)
        Me.OwnerDraw = True
        MenuFont = SystemInformation.MenuFont
    End Sub

    ''' <summary>
    ''' Builds an empty info object when none is held, so this never returns Nothing, even after
    ''' SetOptionInfo(Nothing).
    ''' </summary>
    Public Function GetOptionInfo() As CLS_MenuOptionInfo
        If infOpcion Is Nothing Then
            infOpcion = New LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo
        End If
        Return infOpcion
    End Function

    Public Sub SetOptionInfo(ByVal Opcion As CLS_MenuOptionInfo)
        infOpcion = Opcion
    End Sub

    Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        Dim sfOpcion As StringFormat = New StringFormat
        MyBase.OnMeasureItem(e)
        sfOpcion.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        sfOpcion.SetTabStops(50, New Single(0) {})
        If MenuIcon IsNot Nothing Then
            ' An icon 16 high with a font 13 high gives 16 + 8 = 24. With a font 16 high the icon
            ' is not taller, so the height is 16 + 2 = 18.
            If MenuIcon.Height > MenuFont.Height Then
                e.ItemHeight = MenuIcon.Height + 8
            Else
                e.ItemHeight = MenuFont.Height + 2
            End If
            ' The 1000 is the layout width for measuring. Adding the icon width plus 10 matches
            ' the x offset the text gets in OnDrawItem.
            e.ItemWidth = CInt((e.Graphics.MeasureString(Text, MenuFont, 1000, sfOpcion).Width)) + MenuIcon.Width + 10
        Else
            e.ItemHeight = 40
            e.ItemWidth = CInt((e.Graphics.MeasureString(Text, MenuFont, 1000, sfOpcion).Width)) + 32 + 10
        End If
        sfOpcion.Dispose()
    End Sub


    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)

        MyBase.OnDrawItem(e)

        Dim sfOpcion As StringFormat = New StringFormat
        Dim sfFuente As SizeF

        e.Graphics.FillRectangle(SystemBrushes.Control, e.Bounds)

        sfOpcion.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show
        sfOpcion.SetTabStops(50, New Single(0) {})

        Dim pincel As Brush

        ' The state may hold several flags, for example "Selected, Focus", so the code checks
        ' whether the name text contains "Selected".
        If InStr(e.State.ToString, DrawItemState.Selected.ToString) > 0 Then
            pincel = New SolidBrush(SystemColors.HighlightText)
            e.Graphics.FillRectangle(SystemBrushes.ActiveCaption, e.Bounds)
        Else
            pincel = New SolidBrush(SystemColors.MenuText)
        End If

        If MenuIcon IsNot Nothing Then
            e.Graphics.DrawIcon(MenuIcon, e.Bounds.Left + 1, e.Bounds.Top + 1)
        End If

        sfFuente = e.Graphics.MeasureString(Me.Text, MenuFont)

        If MenuIcon IsNot Nothing Then
            ' Centres the text vertically. Bounds 24 high and text 15 high give Top + 12 - 7.5 =
            ' Top + 4.5.
            e.Graphics.DrawString(Me.Text, MenuFont, pincel, e.Bounds.Left + MenuIcon.Width + 10, e.Bounds.Top + ((e.Bounds.Height / 2) - (sfFuente.Height / 2)), sfOpcion)
        Else
            e.Graphics.DrawString(Me.Text, MenuFont, pincel, e.Bounds.Left + 32 + 10, e.Bounds.Top + ((e.Bounds.Height / 2) - (sfFuente.Height / 2)), sfOpcion)
        End If

        pincel.Dispose()
        sfOpcion.Dispose()

    End Sub

End Class
