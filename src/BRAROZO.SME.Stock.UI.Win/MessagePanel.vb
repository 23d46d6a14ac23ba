Option Strict On 
Option Explicit On 

Public Class MessagePanel
	Inherits System.Windows.Forms.UserControl
	
#Region " Windows Form Designer generated code "
	
	''' <summary>
	''' lblMessage only exists after InitializeComponent runs, so set no text before it.
	''' </summary>
	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		'Add any initialization after the InitializeComponent() call
		
	End Sub
	
#End Region
End Class
