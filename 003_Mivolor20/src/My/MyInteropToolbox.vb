Option Strict On
Option Explicit On

Imports Microsoft.InteropFormTools

Namespace My
	
	'''<summary>
	''' Allows InteropToolbox to change the design of the forms.
	'''</summary>
	<Global.Microsoft.VisualBasic.HideModuleName()>  _
	Friend Module MyInteropToolbox
		
		''' <summary>
		''' A single toolbox instance, shared by all callers through InteropToolbox.
		''' </summary>
		Private _toolbox As New InteropToolbox()
		
		Public ReadOnly Property InteropToolbox() As InteropToolbox
			Get
				Return MyInteropToolbox._toolbox
			End Get
		End Property
	End Module
End Namespace
