Imports Mivolor.Controls
Imports Mivolor.Controls.Styles
Imports DotSpatial.Projections
Imports OSGB
Imports BSDKW

Partial Public Class frmPeldaVel
#Region "Id"

  ''' <summary>
  ''' Name and Description both override base-class members and return the same fixed display text.
  ''' </summary>
  Public Overrides ReadOnly Property Name() As String
    Get
      Return "Fentafen Mivolor Multi View"
    End Get
  End Property

  Public Overrides ReadOnly Property Description() As String
    Get
      Return "Fentafen Mivolor Multi View"
    End Get
  End Property

#End Region


End Class
