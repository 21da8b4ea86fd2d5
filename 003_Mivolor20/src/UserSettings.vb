Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.Win32
Imports Mivolor.Controls

''' <summary>
''' Class for saving and reading settings and modes.
''' </summary>
''' <remarks></remarks>
Class UserSettings
	''' <summary>
	''' Provides access to the options form.
	''' </summary>
	''' <remarks></remarks>
	Public Shared Settings As Options

       ''' <summary>
       ''' Reads a setting from the registry.
       ''' </summary>
       ''' <param name="keyname"></param>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Shared Function ReadSetting(ByVal keyname As String) As String
           Try
               Dim regkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Fentafen\Mivolor 2.0", False)
               If Not regkey Is Nothing Then
                   ' A missing value yields the empty default. A missing key or any exception
                   ' also returns empty, so callers cannot tell an unset setting from an empty
                   ' one.
                   Dim setting As String = regkey.GetValue(keyname, String.Empty).ToString()
                   regkey.Close()
                   Return setting
               End If
           Catch
           End Try

           Return String.Empty
       End Function

       ''' <summary>
       ''' Saves a setting to the registry.
       ''' </summary>
       ''' <param name="keyname"></param>
       ''' <param name="val"></param>
       ''' <remarks></remarks>
       Public Shared Sub SaveSetting(ByVal keyname As String, ByVal val As String)
           Try
               ' The key is opened writable and created on first save. Any failure is swallowed,
               ' so a save can be lost without notice.
               Dim regkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Fentafen\Mivolor 2.0", True)
               If regkey Is Nothing Then
                   regkey = Registry.CurrentUser.CreateSubKey("Software\Fentafen\Mivolor 2.0")
               End If

               regkey.SetValue(keyname, val)
               regkey.Close()
           Catch
           End Try
       End Sub

       ''' <summary>
       ''' Converts the view/orientation enums to a mode string.
       ''' </summary>
       ''' <param name="view"></param>
       ''' <param name="orientation"></param>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Shared Function ViewAndOrientationToMode(ByVal view As ViewType, ByVal orientation As OrientationType) As String
           ' ORTHO with NORTH gives "NORTHORTHO". OBLIQUE with NORTH gives "NORTH". ORTHO with
           ' UNOBLIQUED gives plain "ORTHO".
           Dim mode As String = orientation.ToString().ToUpper()
           If view = ViewType.ORTHO AndAlso orientation <> OrientationType.UNOBLIQUED Then
               mode += "ORTHO"
           ElseIf view = ViewType.ORTHO Then
               mode = "ORTHO"
           End If

           Return mode
       End Function

       ''' <summary>
       ''' Converts the mode string to a view enum.
       ''' </summary>
       ''' <param name="mode"></param>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Shared Function ModeToView(ByVal mode As String) As ViewType
           ' Contains is case-sensitive, so the mode must be uppercase. "MOSAIC" also counts as
           ' the ortho view, and a Nothing mode throws.
           If mode.Contains("ORTHO") OrElse mode.Contains("MOSAIC") Then
               Return ViewType.ORTHO
           End If

           ' In case of obliques, the mode is a direction (e.g. "NORTH").
           Return ViewType.OBLIQUE
       End Function

       ''' <summary>
       ''' Converts the mode string to an orientation enum.
       ''' </summary>
       ''' <param name="mode"></param>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Shared Function ModeToOrientation(ByVal mode As String) As OrientationType
           ' Only exact uppercase matches are recognised. Anything else, including "MOSAIC",
           ' gives UNOBLIQUED.
           If mode = "NORTHORTHO" OrElse mode = "NORTH" Then
               Return OrientationType.NORTH
           ElseIf mode = "SOUTHORTHO" OrElse mode = "SOUTH" Then
               Return OrientationType.SOUTH
           ElseIf mode = "WESTORTHO" OrElse mode = "WEST" Then
               Return OrientationType.WEST
           ElseIf mode = "EASTORTHO" OrElse mode = "EAST" Then
               Return OrientationType.EAST
           End If

           Return OrientationType.UNOBLIQUED
       End Function

       ''' <summary>
       ''' Converts the mode string to both view and orientation enums.
       ''' </summary>
       ''' <param name="mode"></param>
       ''' <param name="view"></param>
       ''' <param name="orientation"></param>
       ''' <remarks></remarks>
       Public Shared Sub ModeToViewAndOrientation(ByVal mode As String, ByRef view As ViewType, ByRef orientation As OrientationType)
           ' As in ModeToView, "MOSAIC" also selects the ortho view.
           If mode.Contains("ORTHO") OrElse mode.Contains("MOSAIC") Then
               view = ViewType.ORTHO
               ' An ortho mode without a known direction prefix keeps UNOBLIQUED.
               orientation = OrientationType.UNOBLIQUED

               If mode = "NORTHORTHO" Then
                   orientation = OrientationType.NORTH
               ElseIf mode = "SOUTHORTHO" Then
                   orientation = OrientationType.SOUTH
               ElseIf mode = "WESTORTHO" Then
                   orientation = OrientationType.WEST
               ElseIf mode = "EASTORTHO" Then
                   orientation = OrientationType.EAST
               End If
           Else
               view = ViewType.OBLIQUE
               ' Any unrecognised oblique mode defaults to NORTH. ModeToOrientation returns
               ' UNOBLIQUED for the same input.
               orientation = OrientationType.NORTH

               If mode = "SOUTH" Then
                   orientation = OrientationType.SOUTH
               ElseIf mode = "WEST" Then
                   orientation = OrientationType.WEST
               ElseIf mode = "EAST" Then
                   orientation = OrientationType.EAST
               End If
           End If
       End Sub
End Class
