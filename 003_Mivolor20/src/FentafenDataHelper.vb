' Builds map overlays from each .jpg file in the top level of a folder and removes them again
' later. GetOverlays picks a projection for each image, adds a tiled raster layer for it to the
' map, and returns the new layers. The caller keeps that list and passes it to
' RemovePreviousLibraryOverlays, which takes those layers off the map and empties the list so it
' can be filled again. A missing folder gives an empty list.
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Mivolor.Controls

Public Class FentafenDataHelper

    Public Shared Function GetOverlays(ByVal map As Mivolor.Controls.Map, ByVal libraryPath As String) As List(Of Mivolor.Controls.Layer)
        Dim newLayers As New List(Of Mivolor.Controls.Layer)
        Dim libraryInfo As New System.IO.DirectoryInfo(libraryPath)

        If libraryInfo.Exists Then
            Dim files As IO.FileInfo() = libraryInfo.GetFiles("*.jpg", SearchOption.TopDirectoryOnly)

            For Each file As IO.FileInfo In files

                'Try to set projection if not use spherical mercator
                Dim osrProj As Mivolor.Controls.ProjectionOsr = ProjectionsLookup.LookupRasterProjection(file.FullName)
                ' If the image has no projection of its own, a sidecar file with the same base
                ' name is tried next, for example "D:\lib\a.jpg" gives "D:\lib\a.prj".
                If osrProj Is Nothing Then
                    Dim externalProjectionFileNameNoExt As String = System.IO.Path.GetFileNameWithoutExtension(file.FullName)
                    Dim externalProjectionFileName As String = IO.Path.GetDirectoryName(file.FullName) + "\" + externalProjectionFileNameNoExt + ".prj"
                    osrProj = ProjectionsLookup.LookupUsingPRJFile(externalProjectionFileName)
                End If

                ' Spherical mercator is the last fallback when neither lookup finds a projection.
                If osrProj Is Nothing Then
                    osrProj = ProjectionOsr.SphericalMercator
                End If

                If Not osrProj Is Nothing Then
                    Dim tileImageLayer As New TiledRasterImageLayer(map, file.FullName, osrProj)
                    map.AddOverlay(tileImageLayer)

                    newLayers.Add(tileImageLayer)
                Else
                    Logger.WriteEntry("Unable to determine projection ProjectionsLookup.LookupRasterProjection(" + file.FullName + ");", "Error")
                End If
            Next
        End If

        Return newLayers
    End Function

    Public Shared Sub RemovePreviousLibraryOverlays(ByVal map As Mivolor.Controls.Map, ByVal currentOverlay As List(Of Mivolor.Controls.Layer))
        For Each layer As Mivolor.Controls.Layer In currentOverlay
            map.RemoveOverlay(layer)
        Next
        ' Clearing the list keeps it from holding layers already taken off the map.
        currentOverlay.Clear()
    End Sub

End Class
