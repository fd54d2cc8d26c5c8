Option Strict Off
Option Explicit On

Partial Public Class StammbAusg
	Inherits System.Windows.Forms.Form
	
End Class
