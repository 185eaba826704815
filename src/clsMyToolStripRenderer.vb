Imports System.Windows.Forms
Public Class clsMyToolStripRenderer
	Inherits ToolStripProfessionalRenderer
	''' <summary>
	''' Empty body: no border is drawn.
	''' </summary>
	Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)

	End Sub

	''' <summary>
	''' Empty body: no grip is drawn.
	''' </summary>
	Protected Overrides Sub OnRenderGrip(ByVal e As ToolStripGripRenderEventArgs)

	End Sub
End Class
