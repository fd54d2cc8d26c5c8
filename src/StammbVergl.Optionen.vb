#Region " Option(s), Imports "

	Option Strict On
	Option Explicit On

	Imports System.Drawing.Color

#End Region

Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

End Class
