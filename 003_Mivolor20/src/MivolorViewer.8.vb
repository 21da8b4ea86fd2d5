Option Strict Off
Option Explicit On

Partial Public Class MivolorViewer
	Inherits System.Windows.Forms.UserControl
End Class
