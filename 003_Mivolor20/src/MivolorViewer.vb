Option Strict Off
Option Explicit On
Imports Mivolor.Controls
Imports Mivolor.Controls.Geometries

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
ComClass(MivolorViewer.ClassId, MivolorViewer.InterfaceId, MivolorViewer.EventsId)> _
Partial Public Class MivolorViewer
    Inherits System.Windows.Forms.UserControl

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "33cba0a6-64e1-4156-9085-9f44d390bcde"
    ''' <summary>
    ''' The ComClass attribute exposes this class's public members to COM under InterfaceId. COM
    ''' clients that sink events bind to the source interface identified by EventsId.
    ''' </summary>
    Public Const InterfaceId As String = "95f62022-3bbc-4ec6-ad06-00c83d6fa68c"
    Public Const EventsId As String = "4d922df2-9f5a-4fc0-a855-60dd44db35e1"
#End Region

#Region "Declarations and variables"

    Private _viewframes() As ViewFrame
    Private _activeviewframes() As ViewFrame

    Private _pagecounter As Integer

    'Holds which viewframe was last clicked by the user

    'Radian to Degree converter
    Private Const rad2deg As Double = 57.29577952

    'Degree to Radian converter
    Private Const deg2rad As Double = 0.0174532925199433

#End Region

#Region " Windows Form Designer generated code "
#Region "Designer links"
    'Required by the Windows Form Designer 
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only when Dispose is called explicitly, and False when the
        ' finalizer runs. Other managed objects may already be finalized in the False case, so
        ' they are released only in the True branch.
        If disposing Then
            ' components can be Nothing when no designer component needed a container, so the
            ' check prevents a NullReferenceException on Dispose.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' This runs whether or not disposing is True, so the base UserControl always releases
        ' its window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#End Region

End Class
