''' <summary>
''' Helpers for hosting the UserControl in VB 6 and other ActiveX containers: OLE colors and focus
''' and validation, which such hosts do not drive for .NET controls.
''' </summary>
Friend Class ActiveXControlHelpers

    Public Shared Function GetOleColorFromColor(ByVal c As Color) As Integer
        Return ColorTranslator.ToOle(c)
    End Function

    Public Shared Function GetColorFromOleColor(ByVal oleColor As Integer) As Color
        Return ColorTranslator.FromOle(oleColor)
    End Function

    ''' <summary>
    ''' The handler runs when the control, or any control inside it, loses the focus.
    ''' </summary>
    Public Shared Sub WireUpHandlers(ByVal ctl As Control, ByVal handler As EventHandler)
        AddHandler ctl.LostFocus, handler
        For Each child As Control In ctl.Controls
            WireUpHandlers(child, handler)
        Next
    End Sub

    ''' <summary>
    ''' When the focus has left the user control, its active control is validated.
    ''' </summary>
    Public Shared Sub HandleFocus(ByVal ctl As UserControl)
        If Not ctl.ContainsFocus Then ctl.Validate()
    End Sub

End Class
